' Decides, for a set of numbered cases, whether an assembly instruction stays filtered out for a
' given window. Each private function wraps the window in its own case-specific WindowInfo type
' and then tests one or two rules. A function starts by assuming the instruction is filtered
' (True) and returns False once any rule passes, recording each passing rule through
' AddHistoryLogEntryFilterRule with its rule number and the assembly and instruction IDs. The
' first rule in every function needs a chain of named custom conditions, obtained through the
' inherited CustomCondition, to all be False; each result is stored on the WindowInfo and its
' not-set flag cleared, so a condition is asked for at most once per WindowInfo object. Four
' functions add a second rule that compares the product type and the door or sidelite style
' answers against two panel styles.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns True (instruction filtered) unless its single rule passes: custom conditions
    ''' A11I596C2, A11I596C3 and A11I596C4 must all evaluate False. AssemblyID and InstructionID are
    ''' only forwarded to the history log and play no part in the decision.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case599(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        ' Default outcome: the instruction stays filtered unless a rule below clears it, so a
        ' window that meets no rule yields True.
        Dim bFiltered As Boolean = True

        ' Local alias holding the same reference. The WindowInfo is built from it, while the
        ' condition parameters below are built from SourceWindow directly, so both work on the
        ' same window.
        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        ' A fresh WindowInfo is created on every call, so the cached condition results live on
        ' this object. Whether the not-set flags start out True is decided by the WindowInfo
        ' constructor.
        Dim windowInfo As New WindowInfo_WNAIE599(sourceObj)

        ' The custom condition is only looked up while its not-set flag is still True, and its
        ' answer is kept in the matching CF field.
        If windowInfo.CFNotSet_A11I596C2 Then
            ' CustomCondition receives the condition name and a new parameter object wrapping
            ' SourceWindow; a separate parameter object is built for each lookup.
            windowInfo.CF_A11I596C2 = CustomCondition("A11I596C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            ' Clearing the flag after storing the result means later reads of CF_A11I596C2 on this
            ' WindowInfo reuse the stored value rather than calling CustomCondition again.
            windowInfo.CFNotSet_A11I596C2 = False
        End If
        ' The rule needs the condition to be False, hence the negation. A True condition ends the
        ' chain here and leaves bFiltered at True.
        bCondition = Not windowInfo.CF_A11I596C2
        ' Each later condition is nested inside If bCondition, so it is only evaluated when every
        ' earlier one was False. This works as a short-circuit AND and avoids CustomCondition
        ' calls that could not change the outcome.
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C3 Then
                windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C3 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C3
        End If
        ' bCondition is still True here only if both C2 and C3 were False; otherwise the C4 lookup
        ' is skipped entirely.
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        ' Example: C2=False, C3=False and C4=False give bCondition=True, and the instruction is
        ' let through. Any single True, such as C3=True, leaves bCondition False, and the function
        ' returns True without logging.
        If bCondition Then
            bFiltered = False
            ' Logged only when the rule clears the filter. CStr(False) passes the text "False" as
            ' the outcome, the two -1 arguments are the same in every call in this file, and 55668
            ' identifies which rule fired.
            AddHistoryLogEntryFilterRule(55668, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' True means the instruction stays filtered for this window; False means at least one rule
        ' let it through.
        Return bFiltered

    End Function

    ''' <summary>
    ''' Has two independent rules: the first is the same C2/C3/C4 chain as the case 599 function,
    ''' and the second tests the product type and the panel style answers. Nothing resets bFiltered
    ''' to True, so the result is False if either rule passes, and each passing rule writes its own
    ''' log entry, giving up to two entries per call.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case604(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        ' Uses the case-604 WindowInfo type, which supplies the cached condition fields and the
        ' iPType and style-answer properties read below.
        Dim windowInfo As New WindowInfo_WNAIE604(sourceObj)

        If windowInfo.CFNotSet_A11I596C2 Then
            windowInfo.CF_A11I596C2 = CustomCondition("A11I596C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C2 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C2
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C3 Then
                windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C3 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C3
        End If
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55671, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' Second rule, evaluated whatever the first rule decided. For a product whose iPType is
        ' not Sidelite, the door slab style answer must differ from both "Executive Panel" and
        ' "Dynastie Moulding Pattern".
        bCondition = (windowInfo.iPType <> WeltaRia.ProductTypes.Sidelite) _
            AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")
        ' AndAlso stops at the first False, so this comparison is skipped once the product is a
        ' Sidelite or the answer is "Executive Panel".
        bCondition = bCondition AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")
        ' Two cases reach this branch: a Sidelite product, or a non-Sidelite product whose slab
        ' answer matched a listed style. In the second case the re-test below gives False because
        ' iPType is not Sidelite, so for doors only the slab answer decides.
        If Not bCondition Then
            ' For Sidelite products, the sidelite style answer is checked against the same two
            ' styles instead of the door slab answer.
            bCondition = (windowInfo.iPType = WeltaRia.ProductTypes.Sidelite) _
                AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")
            bCondition = bCondition AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern")
        End If
        ' Example: a Sidelite whose sidelite answer is "Executive Panel" gives False here and logs
        ' nothing for this rule. A door whose slab answer is any other style gives True, clears
        ' the filter and logs 73333.
        If bCondition Then
            bFiltered = False
            ' This rule logs under its own number, separate from the custom-condition rule, so the
            ' history shows which of the two rules cleared the filter.
            AddHistoryLogEntryFilterRule(73333, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' Can return False even when the custom-condition rule failed, as long as the style rule
        ' passed.
        Return bFiltered

    End Function

    ''' <summary>
    ''' Same two-rule structure as the case 604 function, but the style rule reads iBasePType
    ''' instead of iPType, so the Sidelite test uses the WindowInfo's base product type property.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case608(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        ' Each case builds its own WindowInfo type; the cached condition fields and the style
        ' properties come from this case-608 type.
        Dim windowInfo As New WindowInfo_WNAIE608(sourceObj)

        If windowInfo.CFNotSet_A11I596C2 Then
            windowInfo.CF_A11I596C2 = CustomCondition("A11I596C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C2 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C2
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C3 Then
                windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C3 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C3
        End If
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55677, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' Door branch: when the base type is not Sidelite, the slab answer must avoid both listed
        ' styles for the rule to pass.
        bCondition = (windowInfo.iBasePType <> WeltaRia.ProductTypes.Sidelite) _
            AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")
        bCondition = bCondition AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")
        ' Reached for base Sidelite products, and also for non-Sidelite products whose slab answer
        ' matched. The non-Sidelite ones fail the base-type test below and end False.
        If Not bCondition Then
            ' The sidelite branch lists the two styles in the reverse order of the door branch.
            ' Both must differ and the comparisons only read properties, so the result is the same
            ' as in the case 604 check apart from the type property used.
            bCondition = (windowInfo.iBasePType = WeltaRia.ProductTypes.Sidelite) _
                AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern")
            bCondition = bCondition AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(73348, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Logic matches the case 608 function. It uses the case-237 WindowInfo type and logs rule
    ''' numbers 55688 and 73349.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case237(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE237(sourceObj)

        If windowInfo.CFNotSet_A11I596C2 Then
            windowInfo.CF_A11I596C2 = CustomCondition("A11I596C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C2 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C2
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C3 Then
                windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C3 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C3
        End If
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55688, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' Style rule keyed on iBasePType, as in the case 608 function. For example, a non-Sidelite
        ' base type with the slab answer "Dynastie Moulding Pattern" gives False in both branches.
        bCondition = (windowInfo.iBasePType <> WeltaRia.ProductTypes.Sidelite) _
            AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")
        bCondition = bCondition AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")
        ' Only a base Sidelite can turn the result True here, through its sidelite style answer.
        If Not bCondition Then
            bCondition = (windowInfo.iBasePType = WeltaRia.ProductTypes.Sidelite) _
                AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern")
            bCondition = bCondition AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(73349, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Two-rule form like the case 604 function, reading iPType for the Sidelite test. Its
    ''' custom-condition rule logs 55691 and its style rule logs 73334.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case593(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE593(sourceObj)

        If windowInfo.CFNotSet_A11I596C2 Then
            windowInfo.CF_A11I596C2 = CustomCondition("A11I596C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C2 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C2
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C3 Then
                windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C3 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C3
        End If
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55691, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' Same door/sidelite split as the case 604 function; only the order of the two style
        ' comparisons in the Sidelite branch differs, which has no effect on the result.
        bCondition = (windowInfo.iPType <> WeltaRia.ProductTypes.Sidelite) _
            AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel")
        bCondition = bCondition AndAlso (windowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern")
        ' A non-Sidelite product with a matching slab answer falls into this branch but fails the
        ' iPType test, so no second log is written for it.
        If Not bCondition Then
            bCondition = (windowInfo.iPType = WeltaRia.ProductTypes.Sidelite) _
                AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern")
            bCondition = bCondition AndAlso (windowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel")
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(73334, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Single-rule form without the C2 lookup: conditions A11I596C3 and A11I596C4 must both be
    ''' False for the instruction to be let through.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case613(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE613(sourceObj)

        ' C3 is the first link of this chain, so it is looked up unless already cached on the
        ' WindowInfo, and C4 is looked up only when C3 is False.
        If windowInfo.CFNotSet_A11I596C3 Then
            windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C3 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C3
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        ' Example: C3=False and C4=False clear the filter and log 55693. C3=True skips the C4
        ' lookup and returns True.
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55693, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' There is no style rule in this form, so the return value depends only on the two cached
        ' conditions.
        Return bFiltered

    End Function

    ''' <summary>
    ''' Same C3/C4 rule as the case 613 function; only the WindowInfo type and the logged rule
    ''' number 55695 differ.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case600(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE600(sourceObj)

        If windowInfo.CFNotSet_A11I596C3 Then
            windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C3 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C3
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55695, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same C3/C4 rule as the case 613 function, with the case-605 WindowInfo type and log rule
    ''' number 55697.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case605(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE605(sourceObj)

        If windowInfo.CFNotSet_A11I596C3 Then
            windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C3 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C3
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55697, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same C3/C4 rule as the case 613 function, with the case-609 WindowInfo type and log rule
    ''' number 55699.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case609(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE609(sourceObj)

        If windowInfo.CFNotSet_A11I596C3 Then
            windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C3 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C3
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55699, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same C3/C4 rule as the case 613 function, with the case-591 WindowInfo type and log rule
    ''' number 55701.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case591(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE591(sourceObj)

        If windowInfo.CFNotSet_A11I596C3 Then
            windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C3 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C3
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55701, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same C3/C4 rule as the case 613 function, with the case-594 WindowInfo type and log rule
    ''' number 55703.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case594(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE594(sourceObj)

        If windowInfo.CFNotSet_A11I596C3 Then
            windowInfo.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C3 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C3
        If bCondition Then
            If windowInfo.CFNotSet_A11I596C4 Then
                windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I596C4 = False
            End If
            bCondition = Not windowInfo.CF_A11I596C4
        End If
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55703, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Shortest form: the only rule is that custom condition A11I596C4 is False. With no chain and
    ''' no second rule, the return value equals the C4 result.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case614(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE614(sourceObj)

        ' The cache flag is honoured here as well, so a WindowInfo that already holds a C4 result
        ' is not asked again.
        If windowInfo.CFNotSet_A11I596C4 Then
            windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C4 = False
        End If
        ' Example: C4=False gives bCondition=True, a return of False and log entry 55704; C4=True
        ' returns True with no log.
        bCondition = Not windowInfo.CF_A11I596C4
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55704, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same one-condition rule as the case 614 function, using the case-601 WindowInfo type and
    ''' logging 55705.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case601(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE601(sourceObj)

        If windowInfo.CFNotSet_A11I596C4 Then
            windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C4 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C4
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55705, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same one-condition rule as the case 614 function, using the case-606 WindowInfo type and
    ''' logging 55706.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case606(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE606(sourceObj)

        If windowInfo.CFNotSet_A11I596C4 Then
            windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C4 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C4
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55706, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same one-condition rule as the case 614 function, using the case-610 WindowInfo type and
    ''' logging 55707.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case610(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE610(sourceObj)

        If windowInfo.CFNotSet_A11I596C4 Then
            windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C4 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C4
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55707, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same one-condition rule as the case 614 function, using the case-598 WindowInfo type and
    ''' logging 55708.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case598(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE598(sourceObj)

        If windowInfo.CFNotSet_A11I596C4 Then
            windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C4 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C4
        If bCondition Then
            bFiltered = False
            AddHistoryLogEntryFilterRule(55708, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        Return bFiltered

    End Function

    ''' <summary>
    ''' Same one-condition rule as the case 614 function, using the case-602 WindowInfo type and
    ''' logging 55709.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case602(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) As Boolean
        Dim bFiltered As Boolean = True

        Dim sourceObj As WeltaRia.AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim windowInfo As New WindowInfo_WNAIE602(sourceObj)

        ' C4 is looked up only if the new WindowInfo reports it as not set; otherwise the value it
        ' already holds decides.
        If windowInfo.CFNotSet_A11I596C4 Then
            windowInfo.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            windowInfo.CFNotSet_A11I596C4 = False
        End If
        bCondition = Not windowInfo.CF_A11I596C4
        If bCondition Then
            bFiltered = False
            ' A log entry is written only on the path where the filter is cleared, so a True
            ' return leaves no history entry for this instruction.
            AddHistoryLogEntryFilterRule(55709, CStr(bFiltered), AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddInstructionFilterRule, BomHistoryTargets.Assembly)
        End If

        ' Returns the C4 result itself: True when the condition holds and False when it does not.
        Return bFiltered

    End Function

End Class
