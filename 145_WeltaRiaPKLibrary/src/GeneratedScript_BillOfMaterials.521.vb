' Builds bill-of-materials part numbers for a window by string concatenation, with one private
' function per case number, each taking the source window, the assembly ID and the part ID. Each
' function first assigns a fixed prefix. It then appends fragments whose conditions read window
' answers through CSRuleVariableValue on a BOMRule bound to the window, its parent wrapping and
' its grille app, or come from custom conditions, custom values or a lookup table. After each
' fragment it calls an AddHistoryLogEntry method with a rule number, the part number built so far
' and the fragment or source name, so the log follows the order of appends. A per-call WindowInfo
' object caches custom condition results, so repeated checks in one function evaluate each
' condition at most once.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds a hinge part number. It starts with "HINGE-", adds "I-" or "O-" from the swing
    ''' orientation, then a code looked up from the hinge type, then hand letters chosen by
    ''' AssemblyID and custom conditions. For example, AssemblyID 15 with an Inswing answer yields
    ''' "HINGE-I-", then the looked-up code, then "L". Fragments are only ever appended, so every
    ''' rule whose condition holds adds its letter. If both hand conditions hold for one assembly,
    ''' "L" and then "R" are both appended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case22(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim SWindow As WeltaRia.AWindow = SourceWindow
        Dim iWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GApp As WeltaRia.AGrilleApp = Nothing
        iWrap = SWindow.ParentWrapping
        GApp = SWindow.Grilleapp
        ' CurrentRule carries the window context that CSRuleVariableValue receives with each
        ' RuleVariable. SetMainProperties reloads it before answer-based checks, and its first
        ' argument is the same number later written to the history log.
        Dim CurrentRule As New BOMRule
        CurrentRule.Window = SWindow
        CurrentRule.Wrapping = iWrap
        CurrentRule.GrilleApp = GApp
        Dim partIDPart1 As String = String.Empty
        Dim tmpBOMPartInText As String = ""
        Dim ruleApplied As Boolean
        ' WindowInfo supplies the answer values passed into each RuleVariable. It also holds the
        ' CF_ result and CFNotSet_ flag pairs that cache custom conditions within this call.
        Dim WindowInfo As New WindowInfo_WNPC22(SWindow)
        ' Built from the original window and assembly ID, and shared by every CustomCondition call
        ' in this method.
        Dim CustomBOMLookupAttrib As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The prefix rule always applies. It assigns rather than appends, so the result starts
        ' from "HINGE-". It is logged as PartAddedFirst, while every later fragment is logged as
        ' PartAppended.
        ruleApplied = True
        If ruleApplied Then
            partIDPart1 = "HINGE-"
            ReturnValue = partIDPart1
            ' Each history call receives the accumulated part number, not just the new piece, and
            ' takes the appended fragment as its last argument.
            AddHistoryLogEntryStandardValueRule(406, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAddedFirst, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "HINGE-")
        End If
        ' The fourth argument, 22, matches this function's case number, and the first, 50181,
        ' matches the rule number logged if "I-" is appended.
        CurrentRule.SetMainProperties(50181, 0, 0, 22, 0, 0)
        ' Inswing and Outswing are separate rules tested against the same answer. While that
        ' answer reads the same on both calls, at most one of "I-" or "O-" is added, and any other
        ' answer adds neither.
        ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Window, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Main, "Unit Type", "Swing Orientation")) = "Inswing"
        If ruleApplied Then
            partIDPart1 = "I-"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(50181, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "I-")
        End If
        CurrentRule.SetMainProperties(50182, 0, 0, 22, 0, 0)
        ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Window, WindowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Main, "Unit Type", "Swing Orientation")) = "Outswing"
        If ruleApplied Then
            partIDPart1 = "O-"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(50182, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "O-")
        End If
        ' The lookup rule always runs and has no fixed text; its fragment is whatever the lookup
        ' table returns for the hinge type.
        CurrentRule.SetMainProperties(50183, 0, 0, 22, 0, 0)
        ruleApplied = True
        If ruleApplied Then
            ' The second argument, 17, matches the table key "17" passed to LookupAttribute below.
            ' The history entry names the lookup source rather than the appended code.
            CurrentRule.SetLookupProperties(7, 17, "Hardware Hinge Part Code")
            tmpBOMPartInText = CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_Hardware_HingeTypeAnswer", RuleVariableTypes.Window, WindowInfo.QV4_Hardware_HingeTypeAnswer, RuleSections.Hardware, "Hardware", "Hinge Type"))
            ' The hinge type answer, read as text, is the lookup input. CType to
            ' WeltaRia.VSAPKLibrary throws InvalidCastException if this instance is not of that
            ' type.
            partIDPart1 = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(tmpBOMPartInText, String.Empty, String.Empty, "17")
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryLookupTableRule(50183, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "Hardware Hinge Part Code")
        End If
        ' Assemblies 15 and 16 get a hand letter from the ID alone. These rules read no answers,
        ' so CurrentRule is not reloaded before them.
        ruleApplied = AssemblyID = 15
        If ruleApplied Then
            partIDPart1 = "L"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(13925, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "L")
        End If
        ruleApplied = AssemblyID = 16
        If ruleApplied Then
            partIDPart1 = "R"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(50184, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "R")
        End If
        ' The next five blocks form an OR chain over assemblies 17, 30, 31, 32 and 52. Each later
        ' test runs only while ruleApplied is still False, and at most one ID can match, so the
        ' net condition is AssemblyID in that set and AcI621Clt true. For AssemblyID 30, the first
        ' test fails on the ID and the second reaches the custom condition.
        ruleApplied = AssemblyID = 17
        If ruleApplied Then
            ' The custom condition is evaluated only while its CFNotSet flag is True. Clearing the
            ' flag makes every later block in this call reuse CF_AcI621Clt instead of calling
            ' CustomCondition again.
            If WindowInfo.CFNotSet_AcI621Clt Then
                WindowInfo.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                WindowInfo.CFNotSet_AcI621Clt = False
            End If
            ruleApplied = WindowInfo.CF_AcI621Clt
        End If
        ' When AssemblyID matched but the condition was False, the remaining ID tests still run
        ' and fail, so ruleApplied stays False.
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 30
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Clt Then
                    WindowInfo.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Clt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Clt
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 31
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Clt Then
                    WindowInfo.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Clt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Clt
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 32
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Clt Then
                    WindowInfo.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Clt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Clt
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 52
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Clt Then
                    WindowInfo.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Clt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Clt
            End If
        End If
        ' Logged under 54105, which differs from 13925 used for the assembly 15 "L", so the
        ' history tells the two sources of "L" apart.
        If ruleApplied Then
            partIDPart1 = "L"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(54105, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "L")
        End If
        ' Reassigning ruleApplied here keeps the "L" result from carrying into the "R" decision.
        ' The chain repeats over the same five assemblies, gated by AcI621Crt instead.
        ruleApplied = AssemblyID = 17
        If ruleApplied Then
            ' AcI621Crt has its own flag and result pair, so caching it is independent of
            ' AcI621Clt.
            If WindowInfo.CFNotSet_AcI621Crt Then
                WindowInfo.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                WindowInfo.CFNotSet_AcI621Crt = False
            End If
            ruleApplied = WindowInfo.CF_AcI621Crt
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 30
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Crt Then
                    WindowInfo.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Crt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Crt
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 31
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Crt Then
                    WindowInfo.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Crt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Crt
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 32
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Crt Then
                    WindowInfo.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Crt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Crt
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 52
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI621Crt Then
                    WindowInfo.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI621Crt = False
                End If
                ruleApplied = WindowInfo.CF_AcI621Crt
            End If
        End If
        If ruleApplied Then
            partIDPart1 = "R"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(54110, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "R")
        End If
        ' Assemblies 29, 48 and 49 use AcI532Cwhng for "L" and AcI532Chngw for "R". They follow
        ' the same short-circuit chaining and per-call caching as the blocks above.
        ruleApplied = AssemblyID = 29
        If ruleApplied Then
            If WindowInfo.CFNotSet_AcI532Cwhng Then
                WindowInfo.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                WindowInfo.CFNotSet_AcI532Cwhng = False
            End If
            ruleApplied = WindowInfo.CF_AcI532Cwhng
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 48
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI532Cwhng Then
                    WindowInfo.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI532Cwhng = False
                End If
                ruleApplied = WindowInfo.CF_AcI532Cwhng
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 49
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI532Cwhng Then
                    WindowInfo.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI532Cwhng = False
                End If
                ruleApplied = WindowInfo.CF_AcI532Cwhng
            End If
        End If
        If ruleApplied Then
            partIDPart1 = "L"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(57625, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "L")
        End If
        ' Because this is a separate rule, assembly 29, 48 or 49 with both conditions true ends
        ' with "LR".
        ruleApplied = AssemblyID = 29
        If ruleApplied Then
            If WindowInfo.CFNotSet_AcI532Chngw Then
                WindowInfo.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                WindowInfo.CFNotSet_AcI532Chngw = False
            End If
            ruleApplied = WindowInfo.CF_AcI532Chngw
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 48
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI532Chngw Then
                    WindowInfo.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI532Chngw = False
                End If
                ruleApplied = WindowInfo.CF_AcI532Chngw
            End If
        End If
        If Not ruleApplied Then
            ruleApplied = AssemblyID = 49
            If ruleApplied Then
                If WindowInfo.CFNotSet_AcI532Chngw Then
                    WindowInfo.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_AcI532Chngw = False
                End If
                ruleApplied = WindowInfo.CF_AcI532Chngw
            End If
        End If
        If ruleApplied Then
            partIDPart1 = "R"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(57626, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "R")
        End If
        ' The result is never empty, because the constant prefix is always assigned first.
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Builds a screw part number. It is always "HSCREWGM-2", plus "-UNUSED" when the door panel or
    ''' sidelite glass moulding answer is "PVC Interior / PVC Exterior" and the
    ''' IsGlassMouldingIncluded custom condition is true. For example, a matching door panel answer
    ''' with the condition returning True gives "HSCREWGM-2-UNUSED".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case28(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim SWindow As WeltaRia.AWindow = SourceWindow
        Dim iWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GApp As WeltaRia.AGrilleApp = Nothing
        iWrap = SWindow.ParentWrapping
        GApp = SWindow.Grilleapp
        Dim CurrentRule As New BOMRule
        CurrentRule.Window = SWindow
        CurrentRule.Wrapping = iWrap
        CurrentRule.GrilleApp = GApp
        Dim partIDPart1 As String = String.Empty
        Dim ruleApplied As Boolean
        Dim WindowInfo As New WindowInfo_WNPC28(SWindow)
        Dim CustomBOMLookupAttrib As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The constant prefix is assigned and logged as PartAddedFirst before any condition is
        ' read.
        ruleApplied = True
        If ruleApplied Then
            partIDPart1 = "HSCREWGM-2"
            ReturnValue = partIDPart1
            AddHistoryLogEntryStandardValueRule(51628, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAddedFirst, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "HSCREWGM-2")
        End If
        CurrentRule.SetMainProperties(85645, 0, 0, 28, 0, 0)
        ' The door panel answer is checked first. The sidelite answer is read only when that
        ' comparison or the custom condition left ruleApplied False.
        ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Window, WindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.Main, "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior"
        If ruleApplied Then
            ' Caching means IsGlassMouldingIncluded is evaluated at most once, even if the
            ' sidelite branch also reaches it. If it returned False, the sidelite branch also
            ' yields False.
            If WindowInfo.CFNotSet_IsGlassMouldingIncluded Then
                WindowInfo.CF_IsGlassMouldingIncluded = CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                WindowInfo.CFNotSet_IsGlassMouldingIncluded = False
            End If
            ruleApplied = WindowInfo.CF_IsGlassMouldingIncluded
        End If
        If Not ruleApplied Then
            ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Window, WindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Main, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior"
            If ruleApplied Then
                If WindowInfo.CFNotSet_IsGlassMouldingIncluded Then
                    WindowInfo.CF_IsGlassMouldingIncluded = CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(CustomBOMLookupAttrib))
                    WindowInfo.CFNotSet_IsGlassMouldingIncluded = False
                End If
                ruleApplied = WindowInfo.CF_IsGlassMouldingIncluded
            End If
        End If
        ' Both branches of the OR log under rule 85645, so the history does not show which panel
        ' answer matched.
        If ruleApplied Then
            partIDPart1 = "-UNUSED"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(85645, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "-UNUSED")
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Builds a sweep part number from "HH___", then "GVSWP" or "WPSWP" by sill type, then the
    ''' result of the GetSweepType custom value. With a "Handicapped" sill the result is
    ''' "HH___GVSWP" followed by the sweep type. With any other sill it is "HH___WPSWP" followed by
    ''' the sweep type.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case29(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim SWindow As WeltaRia.AWindow = SourceWindow
        Dim iWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GApp As WeltaRia.AGrilleApp = Nothing
        iWrap = SWindow.ParentWrapping
        GApp = SWindow.Grilleapp
        Dim CurrentRule As New BOMRule
        CurrentRule.Window = SWindow
        CurrentRule.Wrapping = iWrap
        CurrentRule.GrilleApp = GApp
        Dim partIDPart1 As String = String.Empty
        Dim ruleApplied As Boolean
        Dim WindowInfo As New WindowInfo_WNPC29(SWindow)
        Dim CustomBOMLookupAttrib As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The constant prefix is assigned and logged as PartAddedFirst; CurrentRule is reloaded
        ' only for the answer-based rules that follow.
        ruleApplied = True
        If ruleApplied Then
            partIDPart1 = "HH___"
            ReturnValue = partIDPart1
            AddHistoryLogEntryStandardValueRule(13923, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAddedFirst, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "HH___")
        End If
        CurrentRule.SetMainProperties(50006, 0, 0, 29, 0, 0)
        ' A "Handicapped" sill adds "GVSWP". Rule 50006 is both the SetMainProperties number and
        ' the logged rule number.
        ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Window, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.Main, "Frame", "Sill Type")) = "Handicapped"
        If ruleApplied Then
            partIDPart1 = "GVSWP"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(50006, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "GVSWP")
        End If
        CurrentRule.SetMainProperties(50007, 0, 0, 29, 0, 0)
        ' The three alternatives are: slab not Fiberglass; Fiberglass with Smooth texture; and
        ' Fiberglass with any other texture. Each also requires a sill other than Handicapped.
        ' Together they reduce to sill not Handicapped, so exactly one of "GVSWP" and "WPSWP" is
        ' added while the answers read consistently.
        ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Window, WindowInfo.QV4_UnitType_SlabMaterialAnswer, RuleSections.Main, "Unit Type", "Slab Material")) <> "Fiberglass"
        ' AndAlso skips reading the sill answer once the slab test has failed. With slab
        ' "Fiberglass", this first alternative fails and the next block is tried.
        ruleApplied = ruleApplied AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Window, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.Main, "Frame", "Sill Type")) <> "Handicapped"
        If Not ruleApplied Then
            ' Reached only when the first alternative failed. With slab "Fiberglass" and texture
            ' "Smooth", this passes if the sill is not Handicapped.
            ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Window, WindowInfo.QV4_UnitType_SlabMaterialAnswer, RuleSections.Main, "Unit Type", "Slab Material")) = "Fiberglass"
            ruleApplied = ruleApplied AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Window, WindowInfo.QV5_UnitType_FiberglassDoorTextureAnswer, RuleSections.Main, "Unit Type", "Fiberglass Door Texture")) = "Smooth"
            ruleApplied = ruleApplied AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Window, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.Main, "Frame", "Sill Type")) <> "Handicapped"
        End If
        If Not ruleApplied Then
            ' Covers Fiberglass with a non-Smooth texture. If this also fails, the sill must be
            ' Handicapped, and "WPSWP" is skipped.
            ruleApplied = CSRuleVariableValue(CurrentRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Window, WindowInfo.QV4_UnitType_SlabMaterialAnswer, RuleSections.Main, "Unit Type", "Slab Material")) = "Fiberglass"
            ruleApplied = ruleApplied AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Window, WindowInfo.QV5_UnitType_FiberglassDoorTextureAnswer, RuleSections.Main, "Unit Type", "Fiberglass Door Texture")) <> "Smooth"
            ruleApplied = ruleApplied AndAlso CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Window, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.Main, "Frame", "Sill Type")) <> "Handicapped"
        End If
        If ruleApplied Then
            partIDPart1 = "WPSWP"
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryStandardValueRule(50007, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "WPSWP")
        End If
        ' The sweep type is always appended, whatever the earlier rules added.
        ruleApplied = True
        If ruleApplied Then
            ' CustomBOMValue receives the shared lookup attributes. The history call below names
            ' the custom function rather than the text it returned.
            partIDPart1 = CustomBOMValue("GetSweepType", New CustomBOMValueParam(CustomBOMLookupAttrib))
            ReturnValue = ReturnValue & partIDPart1
            AddHistoryLogEntryCustomFunctionRule(50073, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAppended, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "GetSweepType")
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Returns the constant "H1/8SPACER" for any window and assembly, logged once under rule 12. It
    ''' creates no WindowInfo or lookup attributes, since no condition is evaluated.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case30(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty
        Dim SWindow As WeltaRia.AWindow = SourceWindow
        Dim iWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim GApp As WeltaRia.AGrilleApp = Nothing
        iWrap = SWindow.ParentWrapping
        GApp = SWindow.Grilleapp
        Dim CurrentRule As New BOMRule
        CurrentRule.Window = SWindow
        CurrentRule.Wrapping = iWrap
        CurrentRule.GrilleApp = GApp
        Dim partIDPart1 As String = String.Empty
        Dim ruleApplied As Boolean
        ruleApplied = True
        If ruleApplied Then
            partIDPart1 = "H1/8SPACER"
            ReturnValue = partIDPart1
            AddHistoryLogEntryStandardValueRule(12, ReturnValue, AssemblyID, -1, PartID,
                -1, NonCS_BillOfMaterials.BomHistoryActions.PartAddedFirst, NonCS_BillOfMaterials.BomHistoryTargets.PartNumberOnly, "H1/8SPACER")
        End If
        Return ReturnValue
    End Function
End Class
