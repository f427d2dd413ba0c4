' Computes bill-of-materials values for a window: item names in the 510 sub-rules and a numeric
' quantity in case 515. Each sub-rule takes the running result in rc, applies conditional steps
' that replace or adjust it, and returns it so the next step or rule builds on it. Case515 builds
' one rule object and one window-property snapshot, picks a sub-rule from the mulling construction
' answer, then multiplies by 1 and rounds to sixteenths. Custom conditions are cached on the
' snapshot through paired CF_ and CFNotSet_ members. Each applied step logs its rule number,
' resulting value and operand.
Imports WeltaRia.PKLibrary.ACSDHungarianNotation

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the fixed item name "CLP" whatever rc held on entry, and logs the move. The criteria
    ''' are empty, so the value is set on every call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case510_R80746(
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV510,
        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sTmpStr As String = String.Empty
        Dim bMatch As Boolean

        'CALCULATION DETAILS
        '**** Item Name = CLP ; UNIT=EACH ; 

        bMatch = True 'default to true for empty criteria
        If bMatch Then
            sTmpStr = "CLP"
            rc = sTmpStr
            ' The log records rc after assignment, so the history shows the value this rule
            ' produced rather than the one passed in.
            AddHistoryLogEntryStandardValueRule(80745, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Move, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "CLP")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Sets the item name to "STP1-MO", then replaces it with "STP1-FX" when any of four
    ''' alternative criteria groups holds. The later If Not bMatch blocks chain these groups as an
    ''' OR: the first group that evaluates True stops the remaining ones from being tried.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case510_R80744(
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV510,
        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sTmpStr As String = String.Empty
        Dim bMatch As Boolean

        'CALCULATION DETAILS
        '**** Item Name = STP1-MO, then STP1-FX when the criteria match ; UNIT=EACH ; 

        bMatch = True 'default to true for empty criteria
        If bMatch Then
            sTmpStr = "STP1-MO"
            rc = sTmpStr
            AddHistoryLogEntryStandardValueRule(65935, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Move, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "STP1-MO")
        End If

        ' Re-targets the shared rule object to rule 65936 for case 510 before reading the answer
        ' through it. The same object is reused by the caller, so it keeps these properties after
        ' this method returns.
        oRule.SetMainProperties(65936, 0, 510, 0, 0, 0)
        ' First group: the door call width must be negative (zero or positive fails) and the
        ' custom slab answer must be exactly "Cut Slab". AndAlso skips the answer lookup when the
        ' width test already fails.
        bMatch = (winProps.DV4_DoorCallWidthValue < 0.0F _
          AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Answer, winProps.QV6_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Default, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab") _
          )

        If bMatch Then
            ' Lazy evaluation: CustomCondition runs only while the CFNotSet_ flag is still True.
            ' The flag is then cleared, so later steps and later rules using the same winProps
            ' reuse the cached result.
            If winProps.CFNotSet_A11I520Cdr Then
                winProps.CF_A11I520Cdr = CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cdr = False
            End If
            bMatch = winProps.CF_A11I520Cdr
        End If
        If bMatch Then
            If winProps.CFNotSet_A11I520Cfx Then
                winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfx = False
            End If
            bMatch = winProps.CF_A11I520Cfx
        End If
        ' Second group, tried only when the first failed: A11I520Csl, HasCustomRightSidelite,
        ' IsSideliteCutSlab and A11I520Cfx must all hold. A11I520Cfx may already be cached from
        ' the first group, in which case it is not evaluated again.
        If Not bMatch Then
            If winProps.CFNotSet_A11I520Csl Then
                winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Csl = False
            End If
            bMatch = winProps.CF_A11I520Csl
            If bMatch Then
                If winProps.CFNotSet_HasCustomRightSidelite Then
                    winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_HasCustomRightSidelite = False
                End If
                bMatch = winProps.CF_HasCustomRightSidelite
            End If
            If bMatch Then
                If winProps.CFNotSet_IsSideliteCutSlab Then
                    winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsSideliteCutSlab = False
                End If
                bMatch = winProps.CF_IsSideliteCutSlab
            End If
            If bMatch Then
                If winProps.CFNotSet_A11I520Cfx Then
                    winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Cfx = False
                End If
                bMatch = winProps.CF_A11I520Cfx
            End If
        End If
        ' Third alternative: A11I520Cfd alone is enough to select "STP1-FX".
        If Not bMatch Then
            If winProps.CFNotSet_A11I520Cfd Then
                winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Cfd = False
            End If
            bMatch = winProps.CF_A11I520Cfd
        End If
        ' Last alternative: the weatherstrip answer equals "Magnetic Weatherstrip". When this also
        ' fails, rc keeps "STP1-MO".
        If Not bMatch Then
            bMatch = (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_WeatherstripAnswer", RuleVariableTypes.Answer, winProps.QV7_Frame_WeatherstripAnswer, RuleSections.Default, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        End If
        If bMatch Then
            sTmpStr = "STP1-FX"
            rc = sTmpStr
            AddHistoryLogEntryStandardValueRule(65936, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Move, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "STP1-FX")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Quantity for instruction case 515. It starts empty and runs at most one of two sub-rules
    ''' chosen by the mulling construction answer. It then scales by 1 and rounds, so a numeric
    ''' result is always snapped to sixteenths, while a non-numeric result is passed on or replaced
    ''' by an error text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case515(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' ----------------------------------------------------------------------------
        ' Parameters: SourceWindow.  The source window that this BillOfMaterialsValueRule
        '                            is being processed against.
        ' ----------------------------------------------------------------------------

        Dim sRtnStr As String = String.Empty
        Dim oCurrentWindow As AWindow
        Dim waCurrentWrapping As MIREVELWrapping = Nothing
        Dim gaCurrentGrilleApp As AGrilleApp = Nothing
        Dim sTmpStr As String
        Dim fRtnSng As Single
        Dim fInstValSng As Single
        Dim testRule As BOMRule
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes

        ' The rule object carries the window, its parent wrapping and its grille app, and is
        ' passed by reference into the sub-rules.
        oCurrentWindow = SourceWindow
        waCurrentWrapping = oCurrentWindow.ParentWrapping
        gaCurrentGrilleApp = oCurrentWindow.Grilleapp
        testRule = New BOMRule()
        testRule.Window = oCurrentWindow
        testRule.Wrapping = waCurrentWrapping
        testRule.GrilleApp = gaCurrentGrilleApp


        sTmpStr = String.Empty
        fRtnSng = 0
        fInstValSng = 0


        ' One property snapshot is built per call and handed to every sub-rule. Its cached custom
        ' conditions therefore live only as long as this call.
        Dim winPropértie As WindowInfo_WNAIV515 = New WindowInfo_WNAIV515(oCurrentWindow)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bPassedCriteria As Boolean

        ' The two criteria test the same answer with <> and =, so for a given answer only one of
        ' the sub-rules runs. If neither runs, sRtnStr stays empty.
        testRule.SetMainProperties(57713, 0, 0, 0, 0, 0)
        bPassedCriteria = CSRuleVariableValue(testRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, winPropértie.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Default, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
        If bPassedCriteria Then

            sRtnStr = GetWindowInstructionValue_Case515_R57713(AssemblyID, InstructionID, sRtnStr, testRule, winPropértie, oAttributes)
        End If


        ' The rule object must be reset here because R57713 re-targets it to rule 73850 while it
        ' runs. Without the reset, the second lookup would carry that sub-rule's properties.
        testRule.SetMainProperties(57719, 0, 0, 0, 0, 0)
        bPassedCriteria = CSRuleVariableValue(testRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, winPropértie.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Default, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"

        If bPassedCriteria Then
            sRtnStr = GetWindowInstructionValue_Case515_R57719(AssemblyID, InstructionID, sRtnStr, testRule, winPropértie, oAttributes)
        End If


        ' The multiply step has no criteria, so it always runs and always logs under rule 62179.
        bPassedCriteria = True
        If bPassedCriteria Then

            sTmpStr = "1"
            ' On success FormatAsSingle leaves the parsed number in fRtnSng, which is multiplied
            ' by the parsed instruction value "1".
            If FormatAsSingle(sRtnStr, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng *= fInstValSng

                    ' 1 / 16 is floating-point division, giving 0.0625, so the value is rounded
                    ' with a 1/16 increment toward the nearest step. For example, 23.47 becomes
                    ' 23.5 when rounded to the nearest multiple of 0.0625.
                    fRtnSng = Round(fRtnSng, 1 / 16, RoundingDirections.Nearest)

                    sRtnStr = SingleToString(fRtnSng)
                Else
                    sRtnStr = sTmpStr
                End If


            Else
                ' A non-numeric, non-empty result, such as an item name or an earlier error text,
                ' is left unchanged. Only an empty result is replaced by the formatted error for
                ' rule 62179.
                If sRtnStr.Length = 0 Then
                    sRtnStr = String.Format(m_sError, "62179", "multiply by")
                End If

            End If

            ' The log is written whether the multiply succeeded or not, so a failed parse also
            ' leaves a history entry with the current string.
            AddHistoryLogEntryStandardValueRule(62179, sRtnStr,
                                        AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Multiply,
                                        NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "1")
        End If

        Return sRtnStr
    End Function

    ''' <summary>
    ''' Starts the quantity from the Unit assembly's Panel3Width and subtracts fixed allowances
    ''' chosen by custom conditions. When A11I517C4 and A11I482Cas both hold, it then continues in
    ''' R73856. Because every step reparses rc, an empty or non-numeric Panel3Width stops the
    ''' arithmetic: an empty one becomes an error text and a non-empty one passes through unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case515_R57713(
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV515,
        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sTmpStr As String = String.Empty
        Dim fRtnSng As Single = 0.0
        Dim fInstValSng As Single = 0.0
        Dim bMatch As Boolean

        'CALCULATION DETAILS
        '**** Quantity = Unit Dim "Panel3Width" ; UNIT=DEFINED IN LOOKUP TABLE ; ROUNDING=NONE (default) ; 

        bMatch = True 'default to true for empty criteria
        ' The incoming rc is discarded here, because the criteria are empty and the looked-up
        ' Panel3Width always replaces it.
        If bMatch Then
            sTmpStr = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel3Width")

            rc = sTmpStr
            AddHistoryLogEntryVirtualFunctionRule(73844, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Move, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Other Assembly Instruction Value", "Unit", "Panel3Width")
        End If

        ' A11I521Cac controls a 0.9375 deduction that is independent of the later steps. For
        ' example, with Panel3Width 30, rc becomes 29.0625.
        If winProps.CFNotSet_A11I521Cac Then
            winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cac = False
        End If
        bMatch = winProps.CF_A11I521Cac
        If bMatch Then

            sTmpStr = "0.9375"
            ' When rc is not numeric, the subtraction is skipped. If rc is empty it becomes the
            ' formatted error for rule 73847; otherwise it is left as is.
            If FormatAsSingle(rc, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng -= fInstValSng
                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If


            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73847", "subtract from")
                End If

            End If
            AddHistoryLogEntryStandardValueRule(73847, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "0.9375")
        End If


        ' The 1.125 deduction applies when A11I521Csa holds, or when A11I521Cf holds without
        ' A11I521Csl. The next two blocks add the remaining cases. Each alternative is tried only
        ' while the earlier ones have failed.
        If winProps.CFNotSet_A11I521Csa Then
            winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csa = False
        End If
        bMatch = winProps.CF_A11I521Csa
        If Not bMatch Then
            If winProps.CFNotSet_A11I521Cf Then
                winProps.CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cf = False
            End If
            bMatch = winProps.CF_A11I521Cf
            If bMatch Then
                If winProps.CFNotSet_A11I521Csl Then
                    winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csl = False
                End If
                bMatch = Not winProps.CF_A11I521Csl
            End If
        End If

        ' With A11I521Csl set, hinging on the left or on the right also selects the 1.125
        ' deduction.
        If Not bMatch Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bMatch = winProps.CF_A11I521Csl
            If bMatch Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                bMatch = winProps.CF_IsHingedOnLeftSL
            End If
        End If

        If Not bMatch Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bMatch = winProps.CF_A11I521Csl
            If bMatch Then
                If winProps.CFNotSet_IsHingedOnRightSL Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                bMatch = winProps.CF_IsHingedOnRightSL
            End If
        End If

        ' Continuing the example: with A11I521Csl and left hinging, 29.0625 becomes 27.9375.
        If bMatch Then

            sTmpStr = "1.125"
            If FormatAsSingle(rc, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng -= fInstValSng
                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If


            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73848", "subtract from")
                End If

            End If
            AddHistoryLogEntryStandardValueRule(73848, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "1.125")
        End If

        ' The 1.25 deduction needs A11I521Csl with neither left nor right hinging. When A11I521Csl
        ' is true, exactly one of the 1.125 and 1.25 deductions applies. When it is false, 1.25
        ' never applies and 1.125 applies only through A11I521Csa or A11I521Cf.
        If winProps.CFNotSet_A11I521Csl Then
            winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csl = False
        End If
        bMatch = winProps.CF_A11I521Csl
        If bMatch Then
            If winProps.CFNotSet_IsHingedOnLeftSL Then
                winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            bMatch = Not winProps.CF_IsHingedOnLeftSL
        End If
        If bMatch Then
            If winProps.CFNotSet_IsHingedOnRightSL Then
                winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            bMatch = Not winProps.CF_IsHingedOnRightSL
        End If

        ' Like the other deductions, this one is logged even when rc could not be parsed, so the
        ' history shows the untouched or error value.
        If bMatch Then

            sTmpStr = "1.25"
            If FormatAsSingle(rc, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng -= fInstValSng
                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If


            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73849", "subtract from")
                End If

            End If
            AddHistoryLogEntryStandardValueRule(73849, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "1.25")
        End If

        ' The shared rule object is re-targeted to rule 73850 for case 515. The caller resets it
        ' before its next lookup.
        oRule.SetMainProperties(73850, 0, 515, 0, 0, 0)

        bMatch = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Default, "Unit Type", "Mulling Construction Method")) = _
        "Double-Jamb Continuous"
        ' A 0.125 deduction applies only for "Double-Jamb Continuous" mulling when A13I511Cclp
        ' also holds. Any other answer skips A13I511Cclp entirely.
        If bMatch Then
            If winProps.CFNotSet_A13I511Cclp Then
                winProps.CF_A13I511Cclp = CustomCondition("A13I511Cclp", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A13I511Cclp = False
            End If
            bMatch = winProps.CF_A13I511Cclp
        End If

        If bMatch Then

            sTmpStr = "0.125"
            If FormatAsSingle(rc, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng -= fInstValSng
                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If


            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73850", "subtract from")
                End If

            End If
            AddHistoryLogEntryStandardValueRule(73850, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "0.125")
        End If

        ' When A11I517C4 and A11I482Cas both hold, the current rc is handed on to R73856, which
        ' adds the second panel's width and its own allowances.
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        bMatch = winProps.CF_A11I517C4
        If bMatch Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bMatch = winProps.CF_A11I482Cas
        End If


        ' R73856 receives the same rule object and snapshot, so conditions such as
        ' IsHingedOnLeftSL that are already cached here are not evaluated again.
        If bMatch Then
            rc = GetWindowInstructionValue_Case515_R73856(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Extends the running quantity by 1.375 plus the Unit assembly's Panel4Width, then subtracts
    ''' allowances chosen by the A11I522 conditions. The selection logic mirrors R57713. For
    ''' example, 27.9375 plus 1.375 and a Panel4Width of 30 gives 59.3125 before deductions.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case515_R73856(
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV515,
        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim sTmpStr As String = String.Empty
        Dim fRtnSng As Single = 0.0
        Dim fInstValSng As Single = 0.0
        Dim bMatch As Boolean


        'CALCULATION DETAILS
        '**** Quantity Add 1.375 then add Unit Dim "Panel4Width" ; UNIT=DEFINED IN LOOKUP TABLE ; ROUNDING=NONE (default) ; 
        bMatch = True
        ' The criteria are always met, so both additions run on every call, each reparsing rc
        ' first.
        If bMatch Then
            sTmpStr = "1.375"
            If FormatAsSingle(rc, fRtnSng) Then
                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng += fInstValSng

                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If
            Else
                ' If rc arrives empty, it becomes the error text for rule 73851. That text is
                ' non-numeric and non-empty, so every later step leaves it unchanged.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73851", "add to")

                End If
            End If
            AddHistoryLogEntryStandardValueRule(73851, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "1.375")

            ' When Panel4Width is not numeric but rc is, the else branch replaces rc with that raw
            ' lookup string rather than adding it.
            sTmpStr = _
                   GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel4Width")
            If FormatAsSingle(rc, fRtnSng) Then
                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng += fInstValSng

                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73852", "add to")

                End If
            End If
            AddHistoryLogEntryVirtualFunctionRule(73852, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Other Assembly Instruction Value", "Unit", "Panel4Width")

        End If

        ' A11I522Cac controls an independent 0.9375 deduction. In the example, 59.3125 becomes
        ' 58.375.
        If winProps.CFNotSet_A11I522Cac Then
            winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cac = False
        End If
        bMatch = winProps.CF_A11I522Cac
        If bMatch Then

            sTmpStr = "0.9375"
            If FormatAsSingle(rc, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng -= fInstValSng
                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If

            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73853", "subtract from")

                End If
            End If
            AddHistoryLogEntryStandardValueRule(73853, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "0.9375")
        End If


        ' The same OR chain as in R57713: A11I522Csa, or A11I522Cf without A11I522Csl, or
        ' A11I522Csl with left or right hinging, selects the 1.125 deduction. The hinging
        ' conditions are shared with R57713 through the snapshot cache.
        If winProps.CFNotSet_A11I522Csa Then
            winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csa = False
        End If
        bMatch = winProps.CF_A11I522Csa
        If Not bMatch Then
            If winProps.CFNotSet_A11I522Cf Then
                winProps.CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cf = False
            End If
            bMatch = winProps.CF_A11I522Cf
            If bMatch Then
                If winProps.CFNotSet_A11I522Csl Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = False
                End If
                bMatch = Not winProps.CF_A11I522Csl
            End If
        End If
        If Not bMatch Then
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            bMatch = winProps.CF_A11I522Csl
            If bMatch Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                bMatch = winProps.CF_IsHingedOnLeftSL
            End If
        End If
        If Not bMatch Then
            If winProps.CFNotSet_A11I522Csl Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = False
            End If
            bMatch = winProps.CF_A11I522Csl
            If bMatch Then
                If winProps.CFNotSet_IsHingedOnRightSL Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                bMatch = winProps.CF_IsHingedOnRightSL
            End If
        End If
        If bMatch Then

            sTmpStr = "1.125"
            If FormatAsSingle(rc, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng -= fInstValSng
                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If

            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73854", "subtract from")

                End If
            End If
            AddHistoryLogEntryStandardValueRule(73854, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "1.125")
        End If
        ' The 1.25 deduction needs A11I522Csl with neither hinging side, so exactly one of the two
        ' deductions applies whenever A11I522Csl is true.
        If winProps.CFNotSet_A11I522Csl Then
            winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csl = False
        End If
        bMatch = winProps.CF_A11I522Csl
        If bMatch Then
            If winProps.CFNotSet_IsHingedOnLeftSL Then
                winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnLeftSL = False
            End If
            bMatch = Not winProps.CF_IsHingedOnLeftSL
        End If
        If bMatch Then
            If winProps.CFNotSet_IsHingedOnRightSL Then
                winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            bMatch = Not winProps.CF_IsHingedOnRightSL
        End If

        ' With A11I522Csl and no hinging, the example's 58.375 becomes 57.125. The value is not
        ' rounded here; the caller rounds it to sixteenths afterwards.
        If bMatch Then

            sTmpStr = "1.25"
            If FormatAsSingle(rc, fRtnSng) Then

                If FormatAsSingle(sTmpStr, fInstValSng) Then
                    fRtnSng -= fInstValSng
                    rc = SingleToString(fRtnSng)
                Else
                    rc = sTmpStr
                End If


            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "73855", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(73855, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "1.25")
        End If


        ' rc is returned to R57713, which returns it in turn to Case515 for the final multiply and
        ' rounding.
        Return rc
    End Function

End Class
