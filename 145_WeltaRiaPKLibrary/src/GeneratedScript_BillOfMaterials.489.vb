' Computes part-number strings for window bill-of-materials assemblies, one private function per
' assembly case, each taking the source window, the assembly ID and the part ID and returning the
' assembled text. Most cases wrap the window, its parent wrapping and grille app in a BOMRule, and
' read answers through a per-window WindowInfo object. The result is built from fixed fragments,
' table lookups or helper methods, each chosen by chained conditions. Every fragment that is
' applied is recorded with an AddHistoryLogEntry call that names the rule and the text built so
' far. SetMainProperties must run before CSRuleVariableValue or a lookup so that the rule context
' matches the rule being applied.
#Region "Imports"

Imports WeltaRia.PKLibrary.VSAGlobalConstants
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials

#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Variables"

#End Region

#Region "Shared Methods"

#End Region


#Region "Other Methods"

    ''' <summary>
    ''' Builds the assembly 253 value by concatenation: the fixed "HA___" prefix, one colour code
    ''' from a lookup, the optional fragments "CF", "C" and "M", and a closing "WS". The two lookup
    ''' blocks test the same cached condition, one for False and one for True, so exactly one of
    ''' them runs. Example: with AcI495Cfx False, AcI495Ccomp True, AcI495Cmag False and a looked-up
    ''' code K, the result is "HA___" &amp; K &amp; "C" &amp; "WS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case253(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        'Assembly ID: 253,  Assembly Name: WNPC253,  Part Number: A13I495_,  Part Name: Glass WS RHWindow LowE

        Dim FuncResults As String = String.Empty
        ' The window is dereferenced at once, so SourceWindow must not be Nothing or the property
        ' reads below throw.
        Dim CurrentWindow As AWindow = SourceWindow
        Dim CurrentWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        ' CurrentBOMRule carries the window, wrapping and grille app as context for
        ' CSRuleVariableValue; SetMainProperties restamps its rule fields before each rule that
        ' reads a variable.
        Dim CurrentBOMRule As New BOMRule
        CurrentBOMRule.Window = CurrentWindow
        CurrentBOMRule.Wrapping = CurrentWrapping
        CurrentBOMRule.GrilleApp = CurrentGrilleApp

        Dim Value As String = String.Empty
        Dim OtherVariables As String = String.Empty

        ' WindowInfo supplies the answer values and stores the cached custom-condition results
        ' (the CF_ and CFNotSet_ pairs) for as long as this instance lives.
        Dim WindowInfo As New WindowInfo_WNPC253(CurrentWindow)
        ' LookupInfo bundles the window and assembly ID and is passed to every CustomCondition
        ' call in this method.
        Dim LookupInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The condition is a constant True, so the prefix is always written. It uses = rather than
        ' &= because it must be the first fragment, and it is logged as AddToAssembly, while later
        ' fragments log SingleValueSuccess.
        Dim ActionMainConditionMet As Boolean = (True)
        If ActionMainConditionMet = True Then
            Value = "HA___"
            FuncResults = Value
            AddHistoryLogEntryStandardValueRule(50121, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToAssembly, BomHistoryTargets.Window, Value)

        End If

        ' Rule 50124 and assembly 253 are stamped before the variable read, so CSRuleVariableValue
        ' sees the rule it belongs to.
        CurrentBOMRule.SetMainProperties(50124, 0, 0, 253, 0, 0)
        ' Lazy cache: CustomCondition runs only while the CFNotSet_ flag is True, and then the
        ' flag is cleared, so the checks for rules 50127 and 50133 reuse the stored Boolean.
        ' Without the flag reset, the condition would be evaluated again at each check.
        If WindowInfo.CFNotSet_AcI495Cfx Then
            WindowInfo.CF_AcI495Cfx = CustomCondition("AcI495Cfx", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI495Cfx = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI495Cfx = False)
        If ActionMainConditionMet = True Then  'Action: L63718
            ' The lookup properties and the weatherstrip answer together give OtherVariables, the
            ' key that LookupAttribute resolves against attribute "462"; whatever it returns is
            ' appended as is.
            CurrentBOMRule.SetLookupProperties(397, 462, "Frame WeatherStrip Color Code NEW")
            OtherVariables = CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV2_Frame_WeatherstripColorAnswer, RuleSections.Parameters, "Frame", "Weatherstrip Color"))

            Value = DataAccess.LookupAttribute(OtherVariables, String.Empty, String.Empty, "462")
            FuncResults &= Value
            AddHistoryLogEntryLookupTableRule(50124, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, "Frame WeatherStrip Color Code NEW")

        End If 'Action: L63718

        CurrentBOMRule.SetMainProperties(50127, 0, 0, 253, 0, 0)
        If WindowInfo.CFNotSet_AcI495Cfx Then
            WindowInfo.CF_AcI495Cfx = CustomCondition("AcI495Cfx", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI495Cfx = False
        End If
        ' This is the complement of the test for rule 50124: when the cached condition is True,
        ' the frame options colour answer is used instead, keyed through attribute "382".
        ActionMainConditionMet = (WindowInfo.CF_AcI495Cfx = True)
        If ActionMainConditionMet = True Then  'Action: L63723
            CurrentBOMRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            OtherVariables = CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Parameters, "Color / Finish", "Frame Options Color"))

            Value = DataAccess.LookupAttribute(OtherVariables, String.Empty, String.Empty, "382")
            FuncResults &= Value
            AddHistoryLogEntryLookupTableRule(50127, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, "Frame PVC Color Code (EntranceDoor)")

        End If 'Action: L63723

        ' No SetMainProperties call is made here because this rule only appends a constant and its
        ' history entry names rule 50133 directly, so CurrentBOMRule still holding 50127 is never
        ' read.
        If WindowInfo.CFNotSet_AcI495Cfx Then
            WindowInfo.CF_AcI495Cfx = CustomCondition("AcI495Cfx", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI495Cfx = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI495Cfx = True)
        If ActionMainConditionMet = True Then  'Action: L63728
            Value = "CF"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50133, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L63728

        ' AcI495Ccomp and AcI495Cmag are each evaluated once and do not depend on AcI495Cfx, so
        ' "C" and "M" may both, either or neither follow the colour code, always in that order.
        If WindowInfo.CFNotSet_AcI495Ccomp Then
            WindowInfo.CF_AcI495Ccomp = CustomCondition("AcI495Ccomp", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI495Ccomp = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI495Ccomp = True)
        If ActionMainConditionMet = True Then  'Action: L63933
            Value = "C"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50139, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L63933

        If WindowInfo.CFNotSet_AcI495Cmag Then
            WindowInfo.CF_AcI495Cmag = CustomCondition("AcI495Cmag", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI495Cmag = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI495Cmag = True)
        If ActionMainConditionMet = True Then  'Action: L63728
            Value = "M"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50138, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L63728

        ' Constant True again, so "WS" is always the last fragment and comes after every optional
        ' piece.
        ActionMainConditionMet = (True)
        If ActionMainConditionMet = True Then  'Action: Suffix
            Value = "WS"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50140, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: Suffix

        ' The result is never empty, because the prefix and the suffix are both unconditional.
        Return FuncResults

    End Function 'GetWindowPartIDValue_Case253

    ''' <summary>
    ''' Same structure as the 253 case, with its own WindowInfo_WNPC254 type, AcI496 conditions,
    ''' assembly 254 in SetMainProperties and history rule IDs 50122 to 50143. The lookups and fixed
    ''' fragments are the same, so both cases produce strings of the same shape.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case254(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        'Assembly ID: 254,  Assembly Name: WNPC254,  Part Number: A13I496_,  Part Name: Glass WS LHWindow LowE

        Dim FuncResults As String = String.Empty
        Dim CurrentWindow As AWindow = SourceWindow
        Dim CurrentWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        Dim CurrentBOMRule As New BOMRule
        CurrentBOMRule.Window = CurrentWindow
        CurrentBOMRule.Wrapping = CurrentWrapping
        CurrentBOMRule.GrilleApp = CurrentGrilleApp

        Dim Value As String = String.Empty
        Dim OtherVariables As String = String.Empty

        Dim WindowInfo As New WindowInfo_WNPC254(CurrentWindow)
        Dim LookupInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim ActionMainConditionMet As Boolean = (True)
        If ActionMainConditionMet = True Then  'Action: L65447
            Value = "HA___"
            FuncResults = Value
            AddHistoryLogEntryStandardValueRule(50122, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToAssembly, BomHistoryTargets.Window, Value)

        End If 'Action: L65447

        ' The rule is stamped before the lookup for the same reason as in the 253 case: the
        ' variable read must see rule 50125 and assembly 254.
        CurrentBOMRule.SetMainProperties(50125, 0, 0, 254, 0, 0)
        ' The first check computes and caches AcI496Cfx; the checks for rules 50128 and 50134 then
        ' find the flag cleared and reuse the value.
        If WindowInfo.CFNotSet_AcI496Cfx Then
            WindowInfo.CF_AcI496Cfx = CustomCondition("AcI496Cfx", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI496Cfx = False
        End If
        ' False selects the weatherstrip colour lookup; the True case below selects the frame
        ' options colour, so only one colour code is appended.
        ActionMainConditionMet = (WindowInfo.CF_AcI496Cfx = False)
        If ActionMainConditionMet = True Then  'Action: L65447
            CurrentBOMRule.SetLookupProperties(397, 462, "Frame WeatherStrip Color Code NEW")
            OtherVariables = CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV2_Frame_WeatherstripColorAnswer, RuleSections.Parameters, "Frame", "Weatherstrip Color"))

            Value = DataAccess.LookupAttribute(OtherVariables, String.Empty, String.Empty, "462")
            FuncResults &= Value
            AddHistoryLogEntryLookupTableRule(50125, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, "Frame WeatherStrip Color Code NEW")

        End If 'Action: L65447

        CurrentBOMRule.SetMainProperties(50128, 0, 0, 254, 0, 0)
        If WindowInfo.CFNotSet_AcI496Cfx Then
            WindowInfo.CF_AcI496Cfx = CustomCondition("AcI496Cfx", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI496Cfx = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI496Cfx = True)
        If ActionMainConditionMet = True Then  'Action: L63727
            CurrentBOMRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            OtherVariables = CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Parameters, "Color / Finish", "Frame Options Color"))

            Value = DataAccess.LookupAttribute(OtherVariables, String.Empty, String.Empty, "382")
            FuncResults &= Value
            AddHistoryLogEntryLookupTableRule(50128, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, "Frame PVC Color Code (EntranceDoor)")

        End If 'Action: L63727

        ' Only a constant is appended here, so CurrentBOMRule keeps the 50128 properties; the log
        ' entry names 50134 itself.
        If WindowInfo.CFNotSet_AcI496Cfx Then
            WindowInfo.CF_AcI496Cfx = CustomCondition("AcI496Cfx", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI496Cfx = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI496Cfx = True)
        If ActionMainConditionMet = True Then  'Action: L63732
            Value = "CF"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50134, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L63732

        ' Evaluated independently of AcI496Cfx and of AcI496Cmag, so "C" can appear with or
        ' without "CF" and "M".
        If WindowInfo.CFNotSet_AcI496Ccomp Then
            WindowInfo.CF_AcI496Ccomp = CustomCondition("AcI496Ccomp", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI496Ccomp = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI496Ccomp = True)
        If ActionMainConditionMet = True Then  'Action: L63938
            Value = "C"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50141, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L63938

        If WindowInfo.CFNotSet_AcI496Cmag Then
            WindowInfo.CF_AcI496Cmag = CustomCondition("AcI496Cmag", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_AcI496Cmag = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_AcI496Cmag = True)
        If ActionMainConditionMet = True Then  'Action: L63732
            Value = "M"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50142, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L63732

        ' Unconditional suffix, appended after all optional fragments.
        ActionMainConditionMet = (True)
        If ActionMainConditionMet = True Then  'Action: Suffix
            Value = "WS"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(50143, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: Suffix

        Return FuncResults

    End Function 'GetWindowPartIDValue_Case254

    ''' <summary>
    ''' Builds the assembly 236 value as "HSLABBAG", then zero or more width codes, then at most one
    ''' branding word. Example: if IsSlabCallWidth24 is False, IsSlabCallWidth28 is True, the 34, 35
    ''' and 36 conditions are False and the branding answer is "Classic", the result is
    ''' "HSLABBAG32STANDARD". With no matching width and an unlisted branding, the result is just
    ''' "HSLABBAG".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case236(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        'Assembly ID: 236,  Assembly Name: Backer,  Part Number: HSLABBAG,  Part Name: Backer - Slab

        Dim FuncResults As String = String.Empty
        Dim CurrentWindow As AWindow = SourceWindow
        Dim CurrentWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        Dim CurrentBOMRule As New BOMRule
        CurrentBOMRule.Window = CurrentWindow
        CurrentBOMRule.Wrapping = CurrentWrapping
        CurrentBOMRule.GrilleApp = CurrentGrilleApp

        Dim Value As String = String.Empty
        ' This flag is declared without a value but is assigned at the prefix step before any
        ' read.
        Dim ActionMainConditionMet As Boolean

        Dim WindowInfo As New WindowInfo_WNPC236(CurrentWindow)
        Dim LookupInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The prefix is written with = and logged as AddToAssembly under rule 51519, starting the
        ' string that the later blocks extend.
        ActionMainConditionMet = (True)
        If ActionMainConditionMet = True Then  'Action: L45516
            Value = "HSLABBAG"
            FuncResults = Value
            AddHistoryLogEntryStandardValueRule(51519, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToAssembly, BomHistoryTargets.Window, "HSLABBAG")

        End If 'Action: L45516

        ' The "32" group is an OR chain, and each If ... = False step runs only while all earlier
        ' tests failed. Evaluation therefore stops at the first true condition, and later widths
        ' are neither computed nor cached on that path. The order is 24, 28, 29, 30, 32, 12, 14,
        ' then the two answer values.
        If WindowInfo.CFNotSet_IsSlabCallWidth24 Then
            WindowInfo.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_IsSlabCallWidth24 = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth24 = True)
        If ActionMainConditionMet = False Then
            If WindowInfo.CFNotSet_IsSlabCallWidth28 Then
                WindowInfo.CF_IsSlabCallWidth28 = CustomCondition("IsSlabCallWidth28", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_IsSlabCallWidth28 = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth28 = True)
        End If
        If ActionMainConditionMet = False Then
            If WindowInfo.CFNotSet_IsSlabCallWidth29 Then
                WindowInfo.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_IsSlabCallWidth29 = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth29 = True)
        End If
        If ActionMainConditionMet = False Then
            If WindowInfo.CFNotSet_IsSlabCallWidth30 Then
                WindowInfo.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_IsSlabCallWidth30 = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth30 = True)
        End If
        If ActionMainConditionMet = False Then
            If WindowInfo.CFNotSet_IsSlabCallWidth32 Then
                WindowInfo.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_IsSlabCallWidth32 = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth32 = True)
        End If
        If ActionMainConditionMet = False Then
            If WindowInfo.CFNotSet_IsSlabCallWidth12 Then
                WindowInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_IsSlabCallWidth12 = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth12 = True)
        End If
        If ActionMainConditionMet = False Then
            If WindowInfo.CFNotSet_IsSlabCallWidth14 Then
                WindowInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_IsSlabCallWidth14 = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth14 = True)
        End If
        ' These two tests compare the DV1_SideliteCallWidthAnswer value with exact literals
        ' instead of calling a custom condition, so "Custom" and "Custom-99" also yield "32".
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (WindowInfo.DV1_SideliteCallWidthAnswer = "Custom")
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (WindowInfo.DV1_SideliteCallWidthAnswer = "Custom-99")
        End If
        If ActionMainConditionMet = True Then  'Action: L45570
            Value = "32"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(51524, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L45570

        ' The width groups are separate tests, not an If/Else chain, so each group whose condition
        ' holds appends its own code. "34" depends on IsSlabCallWidth34 alone.
        If WindowInfo.CFNotSet_IsSlabCallWidth34 Then
            WindowInfo.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_IsSlabCallWidth34 = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth34 = True)
        If ActionMainConditionMet = True Then  'Action: L45579
            Value = "34"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(51525, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L45579

        ' Either 35 or 36 gives "36"; IsSlabCallWidth36 is evaluated only when 35 is False.
        If WindowInfo.CFNotSet_IsSlabCallWidth35 Then
            WindowInfo.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_IsSlabCallWidth35 = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth35 = True)
        If ActionMainConditionMet = False Then
            If WindowInfo.CFNotSet_IsSlabCallWidth36 Then
                WindowInfo.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_IsSlabCallWidth36 = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_IsSlabCallWidth36 = True)
        End If
        If ActionMainConditionMet = True Then  'Action: L45738
            Value = "36"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(51527, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L45738

        ' The branding answer is read through CSRuleVariableValue under rule 51536. The "Classic"
        ' comparison runs only when "Standard" fails, and it calls CSRuleVariableValue again under
        ' the same rule stamp.
        CurrentBOMRule.SetMainProperties(51536, 0, 0, 236, 0, 0)
        ActionMainConditionMet = (CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV3_UnitType_ProductBrandingAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV3_UnitType_ProductBrandingAnswer, RuleSections.Strings, "Unit Type", "Product Branding")) = "Standard")
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV3_UnitType_ProductBrandingAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV3_UnitType_ProductBrandingAnswer, RuleSections.Strings, "Unit Type", "Product Branding")) = "Classic")
        End If
        If ActionMainConditionMet = True Then  'Action: L47995
            Value = "STANDARD"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(51536, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L47995

        ' Each branding rule restamps CurrentBOMRule before reading the answer. If the answer
        ' reads the same each time, it can equal only one literal, so at most one of "STANDARD",
        ' "RONA" and "RENO" is appended, and any other branding adds nothing.
        CurrentBOMRule.SetMainProperties(51537, 0, 0, 236, 0, 0)
        ActionMainConditionMet = (CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV3_UnitType_ProductBrandingAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV3_UnitType_ProductBrandingAnswer, RuleSections.Strings, "Unit Type", "Product Branding")) = "Nuance")
        If ActionMainConditionMet = True Then  'Action: L48035
            Value = "RONA"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(51537, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L48035

        CurrentBOMRule.SetMainProperties(51539, 0, 0, 236, 0, 0)
        ActionMainConditionMet = (CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV3_UnitType_ProductBrandingAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV3_UnitType_ProductBrandingAnswer, RuleSections.Strings, "Unit Type", "Product Branding")) = "Omega")
        If ActionMainConditionMet = True Then  'Action: L48061
            Value = "RENO"
            FuncResults &= Value
            AddHistoryLogEntryStandardValueRule(51539, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.SingleValueSuccess, BomHistoryTargets.Window, Value)

        End If 'Action: L48061

        Return FuncResults

    End Function 'GetWindowPartIDValue_Case236

    ''' <summary>
    ''' The assembly 237 value depends only on AssemblyID and picks one of three fixed label
    ''' strings; no WindowInfo or LookupInfo is built. The three ID sets share no value, so at most
    ''' one block matches, and an ID outside all three returns an empty string. Example: 15 fails
    ''' the long list and the 13/14 test, then matches, giving "3x15 LABEL".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case237(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        'Assembly ID: 237,  Assembly Name: Installation Labels,  Part Number: {0} x {1} LABEL,  Part Name: Installation Labels

        Dim FuncResults As String = String.Empty
        Dim CurrentWindow As AWindow = SourceWindow
        Dim CurrentWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        Dim CurrentBOMRule As New BOMRule
        CurrentBOMRule.Window = CurrentWindow
        CurrentBOMRule.Wrapping = CurrentWrapping
        CurrentBOMRule.GrilleApp = CurrentGrilleApp

        Dim ActionMainConditionMet As Boolean
        Dim Value As String = String.Empty

        ' An OR chain over the listed IDs: each step runs only while the flag is still False, so
        ' the comparisons stop at the first match.
        ActionMainConditionMet = (AssemblyID = 21)
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 17)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 30)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 31)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 32)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 20)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 42)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 43)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 44)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 66)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 19)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 45)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 46)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 47)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 63)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 72)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 79)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 18)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 36)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 37)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 38)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 61)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 73)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 84)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 85)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 86)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 87)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 91)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 55)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 56)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 57)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 58)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 59)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 71)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 70)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 69)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 68)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 60)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 24)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 39)
        End If
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 80)
        End If
        If ActionMainConditionMet = True Then  'Action: L42719
            Value = "3x1 LABEL"
            ' Assignment, not append: each label block writes the whole result and logs
            ' AddToAssembly, under rule 14327 here and 14329 and 14331 below.
            FuncResults = Value
            AddHistoryLogEntryStandardValueRule(14327, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToAssembly, BomHistoryTargets.Window, "3x1 LABEL")

        End If 'Action: L42719

        ' The flag is reassigned from scratch here, so a match in the first list does not carry
        ' into this test.
        ActionMainConditionMet = (AssemblyID = 13)
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 14)
        End If
        If ActionMainConditionMet = True Then  'Action: L42728
            Value = "3x5 LABEL"
            FuncResults = Value
            AddHistoryLogEntryStandardValueRule(14329, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToAssembly, BomHistoryTargets.Window, "3x5 LABEL")

        End If 'Action: L42728

        ' The same fresh test for 15 or 16; since 13 to 16 are absent from the first list, no two
        ' label blocks can both apply.
        ActionMainConditionMet = (AssemblyID = 15)
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (AssemblyID = 16)
        End If
        If ActionMainConditionMet = True Then  'Action: L42737
            Value = "3x15 LABEL"
            FuncResults = Value
            AddHistoryLogEntryStandardValueRule(14331, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToAssembly, BomHistoryTargets.Window, "3x15 LABEL")

        End If 'Action: L42737

        Return FuncResults

    End Function 'GetWindowPartIDValue_Case237

    ''' <summary>
    ''' Returns "PTO" or an empty string. The rule needs sGA to start with "Simulated"
    ''' (culture-invariant, ignoring case) together with either iGPI 2, 5 or 11, or iGPI 1 with both
    ''' AcI255 custom conditions False. Example: sGA "simulated x" with iGPI 5 gives "PTO" without
    ''' evaluating either custom condition; with iGPI 1, AcI255C1x False and AcI255Cx1 True, the
    ''' result is empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case241(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim FuncResults As String = String.Empty
        Dim CurrentWindow As AWindow = SourceWindow
        Dim CurrentWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        Dim CurrentBOMRule As New BOMRule
        CurrentBOMRule.Window = CurrentWindow
        CurrentBOMRule.Wrapping = CurrentWrapping
        CurrentBOMRule.GrilleApp = CurrentGrilleApp

        Dim Value As String = String.Empty
        Dim ActionMainConditionMet As Boolean

        ' WindowInfo supplies sGA, iGPI and the cache for the two custom conditions used only in
        ' the iGPI 1 branch.
        Dim WindowInfo As New WindowInfo_WNPC241(CurrentWindow)
        Dim LookupInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' The IsNullOrEmpty test comes first and AndAlso short-circuits, so StartsWith is never
        ' called on Nothing, where it would throw.
        ActionMainConditionMet = (Not String.IsNullOrEmpty(WindowInfo.sGA) AndAlso WindowInfo.sGA.StartsWith("Simulated", StringComparison.InvariantCultureIgnoreCase))
        ' The result is built in two steps: the prefix result is ANDed with a single iGPI value,
        ' and the same prefix test is repeated in each later alternative.
        ActionMainConditionMet = (ActionMainConditionMet AndAlso WindowInfo.iGPI = 2)
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (Not String.IsNullOrEmpty(WindowInfo.sGA) AndAlso WindowInfo.sGA.StartsWith("Simulated", StringComparison.InvariantCultureIgnoreCase))
            ActionMainConditionMet = (ActionMainConditionMet AndAlso WindowInfo.iGPI = 5)
        End If
        ' Each alternative runs only while every earlier one has failed, so once a matching iGPI
        ' is found the remaining checks are skipped.
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (Not String.IsNullOrEmpty(WindowInfo.sGA) AndAlso WindowInfo.sGA.StartsWith("Simulated", StringComparison.InvariantCultureIgnoreCase))
            ActionMainConditionMet = (ActionMainConditionMet AndAlso WindowInfo.iGPI = 11)
        End If
        ' In the iGPI 1 branch, each custom condition is evaluated only if everything before it
        ' held, and both must be False for the rule to apply.
        If ActionMainConditionMet = False Then
            ActionMainConditionMet = (Not String.IsNullOrEmpty(WindowInfo.sGA) AndAlso WindowInfo.sGA.StartsWith("Simulated", StringComparison.InvariantCultureIgnoreCase))
            ActionMainConditionMet = (ActionMainConditionMet AndAlso WindowInfo.iGPI = 1)
            If ActionMainConditionMet = True Then
                If WindowInfo.CFNotSet_AcI255C1x Then
                    WindowInfo.CF_AcI255C1x = CustomCondition("AcI255C1 x", New CustomBOMValueConditionParam(LookupInfo))
                    WindowInfo.CFNotSet_AcI255C1x = False
                End If
                ActionMainConditionMet = (WindowInfo.CF_AcI255C1x = False)
            End If
            If ActionMainConditionMet = True Then
                If WindowInfo.CFNotSet_AcI255Cx1 Then
                    WindowInfo.CF_AcI255Cx1 = CustomCondition("AcI255Cx 1", New CustomBOMValueConditionParam(LookupInfo))
                    WindowInfo.CFNotSet_AcI255Cx1 = False
                End If
                ActionMainConditionMet = (WindowInfo.CF_AcI255Cx1 = False)
            End If
        End If
        ' Plain assignment is enough because "PTO" is the only fragment this case can produce.
        If ActionMainConditionMet = True Then  'Action: L82588
            Value = "PTO"
            FuncResults = Value
            AddHistoryLogEntryStandardValueRule(27772, FuncResults, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToAssembly, BomHistoryTargets.Window, "PTO")

        End If 'Action: L82588

        Return FuncResults

    End Function 'GetWindowPartIDValue_Case241

    ''' <summary>
    ''' Delegates to two rules that cover complementary cases, and each passes FuncResults to a
    ''' helper whose return value replaces it. Rule 84748 applies when A13I509Cclp is True or the
    ''' moulding answer is "Aluminum Capping Clip"; rule 66278 applies when neither holds. If both
    ''' inputs read the same each time, exactly one helper is called.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case242(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        'Assembly ID: 242,  Assembly Name: Backer Life Members,  Part Number: _1_A,  Part Name: Bulk Aluminum Capping

        Dim FuncResults As String = String.Empty
        Dim CurrentWindow As AWindow = SourceWindow
        Dim CurrentWrapping As MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp

        Dim CurrentBOMRule As New BOMRule
        CurrentBOMRule.Window = CurrentWindow
        CurrentBOMRule.Wrapping = CurrentWrapping
        CurrentBOMRule.GrilleApp = CurrentGrilleApp

        Dim ActionMainConditionMet As Boolean

        ' WindowInfo and LookupInfo are built once and passed to whichever helper runs, together
        ' with CurrentBOMRule.
        Dim WindowInfo As New WindowInfo_WNPC242(CurrentWindow)
        Dim LookupInfo As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' The custom condition is tested first and cached here, unconditionally, so the second
        ' rule's check later finds CFNotSet_A13I509Cclp already cleared.
        CurrentBOMRule.SetMainProperties(84748, 0, 0, 0, 0, 0)
        If WindowInfo.CFNotSet_A13I509Cclp Then
            WindowInfo.CF_A13I509Cclp = CustomCondition("A13I509Cclp", New CustomBOMValueConditionParam(LookupInfo))
            WindowInfo.CFNotSet_A13I509Cclp = False
        End If
        ActionMainConditionMet = (WindowInfo.CF_A13I509Cclp = True)
        If ActionMainConditionMet = False Then
            ' Reached only when the custom condition is False; the answer is read under rule 84748
            ' in the Strings section.
            ActionMainConditionMet = (CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Strings, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip")
        End If
        If ActionMainConditionMet = True Then  'Action: L84250
            ' The helper receives the current FuncResults, still empty at this point, with the
            ' rule context, WindowInfo and LookupInfo, and its return value becomes the result.
            FuncResults = GetWindowPartIDValue_Case242_R84748(AssemblyID, PartID, FuncResults, CurrentBOMRule, WindowInfo, LookupInfo)

        End If 'Action: L84250

        CurrentBOMRule.SetMainProperties(66278, 0, 0, 0, 0, 0)
        ' The order differs from rule 84748: the moulding answer is read first, under rule 66278,
        ' and the cached A13I509Cclp value is consulted only when the answer is not the capping
        ' clip, without calling CustomCondition again.
        ActionMainConditionMet = (Not (CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.SystemVariable, WindowInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Strings, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip"))
        If ActionMainConditionMet = True Then
            If WindowInfo.CFNotSet_A13I509Cclp Then
                WindowInfo.CF_A13I509Cclp = CustomCondition("A13I509Cclp", New CustomBOMValueConditionParam(LookupInfo))
                WindowInfo.CFNotSet_A13I509Cclp = False
            End If
            ActionMainConditionMet = (WindowInfo.CF_A13I509Cclp = False)
        End If
        If ActionMainConditionMet = True Then  'Action: L84251
            ' As with rule 84748, the helper's return value replaces FuncResults entirely rather
            ' than being appended to it.
            FuncResults = GetWindowPartIDValue_Case242_R66278(AssemblyID, PartID, FuncResults, CurrentBOMRule, WindowInfo, LookupInfo)

        End If 'Action: L84251

        Return FuncResults


    End Function 'GetWindowPartIDValue_Case242

#End Region

#Region "Old Code"
#End Region

End Class
