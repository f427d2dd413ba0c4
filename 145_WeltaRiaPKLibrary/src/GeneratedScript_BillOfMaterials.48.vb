' Decides, one assembly instruction at a time, whether that instruction stays in a bill of
' materials. Each case number has its own private function, which reads answers from a window-info
' object built from the source window. Each function starts from inclusion and runs its rule
' blocks from top to bottom. Every block that matches overwrites the result and logs an entry
' through AddHistoryLogEntryFilterRule with a rule number, the result as text, the assembly and
' instruction IDs, and a remove or add action. Later blocks overwrite earlier ones, so the last
' matching block decides the outcome, and one call can log several entries. The conditional
' imports pick which product's namespaces supply the shared types, so the same rules build under
' either symbol.
#If PARADIGMPLUS Then
Imports WeltaRia.DBImplementationLayer
Imports WeltaRia.AccessDBImplementationLayer
Imports WeltaRia.PrimeObjects
Imports WeltaRia.AppObjects
#ElseIf SALESPLUS Then
Imports ZALDETIA.SP50.DBImplementationLayer
Imports ZALDETIA.SP50.AccessDBImplementationLayer
Imports ZALDETIA.SP50.PrimeObjects
Imports ZALDETIA.SP50.AppObjects
#End If


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CS Instruction Filtering"

    ''' <summary>
    ''' Each clause pairs a product-type test with one answer: a window that is not PartsOnly is
    ''' judged by its door panel question, and a PartsOnly window by its sidelite question, so only
    ''' one side is consulted for any window.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case250(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Starts true so the instruction is kept unless a block below matches; both blocks here
        ' only ever set it false, so either one matching is enough to drop it.
        Dim bIncludeInstruction As Boolean = True
        ' w is only the argument used to build the window-info object, whose properties supply
        ' every answer tested below.
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE250
        Dim wInfo As WindowInfo_WNAIE250 = New WindowInfo_WNAIE250(w)
        'Exclude if ...
        If False _
                OrElse wInfo.iPType <> ProductTypes.PartsOnly AndAlso (wInfo.QV2_DoorPanel_EnergeticGlassAnswer = "Unanswered") _
                OrElse wInfo.iPType = ProductTypes.PartsOnly AndAlso (wInfo.QV4_SidelitePanel_SideliteEnergeticGlassAnswer = "Unanswered") Then
            bIncludeInstruction = False
            ' The Boolean is passed in its text form, "False" here, with -1 for the two remaining
            ' numeric arguments; when both blocks match, two entries are written, rule 28332 and
            ' then rule 60471.
            AddHistoryLogEntryFilterRule(28332, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Exclude if ...
        If False _
                OrElse wInfo.iPType <> ProductTypes.PartsOnly AndAlso (wInfo.QV5_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") _
                OrElse wInfo.iPType = ProductTypes.PartsOnly AndAlso (wInfo.QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") _
                OrElse wInfo.iPType <> ProductTypes.PartsOnly AndAlso (wInfo.QV5_DoorPanel_DoorGlassFamilyAnswer = "No Glass") _
                OrElse wInfo.iPType = ProductTypes.PartsOnly AndAlso (wInfo.QV6_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") _
                OrElse wInfo.iPType <> ProductTypes.PartsOnly AndAlso (wInfo.QV5_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") _
                OrElse wInfo.iPType = ProductTypes.PartsOnly AndAlso (wInfo.QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") Then
            ' AndAlso binds tighter than OrElse, so each continued line is a separate alternative,
            ' and the leading False only lets every line begin with OrElse. Example: a window that
            ' is not PartsOnly, with door glass family "No Glass", matches the third line.
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(60471, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        ' The result is whatever the last matching block assigned, or the initial True with no log
        ' entry when neither block matched.
        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Uses a default-exclude pattern: the first block always fires, so the instruction is dropped
    ''' and logged under 28037 on every call, and only the include block that follows can bring it
    ''' back.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case469(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE469
        Dim wInfo As WindowInfo_WNAIE469 = New WindowInfo_WNAIE469(w)
        'Exclude if ...
        If True Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(28037, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Include if ...
        If False _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Standard Quick Ship") _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") Then
            ' A ShortDescriptionIDList containing 21 selects the sidelite answer, and otherwise
            ' the door answer is read; the door side accepts two glass families, the sidelite side
            ' only "Standard Complete Line". Example: without 21 and with door answer "Standard
            ' Quick Ship", the result flips back to True and an add-type entry 28041 follows the
            ' 28037 removal.
            bIncludeInstruction = True
            AddHistoryLogEntryFilterRule(28041, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add_BOM_Record, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' The first block excludes when the glass family on the side picked by ShortDescriptionIDList
    ''' (sidelite if it contains 21, door otherwise) is "No Glass" or "Unanswered". The second fires
    ''' only when AssemblyID is 52 and the direct-set sidelite answer is "Full Lite".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case575(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE575
        Dim wInfo As WindowInfo_WNAIE575 = New WindowInfo_WNAIE575(w)
        'Exclude if ...
        If False _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered") Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(47178, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Exclude if ...
        If False _
                OrElse AssemblyID = 52 AndAlso (wInfo.QV6_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") Then
            ' Both blocks only set False, so their order does not change the result, only the
            ' order of the log entries (47178 before 57592).
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(57592, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' The exclusion test is built in two stages, so the custom condition is evaluated only for the
    ''' one glazing method that needs it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1134(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE1134
        Dim wInfo As WindowInfo_WNAIE1134 = New WindowInfo_WNAIE1134(w)
        'Exclude if ...
        Dim bCondition As Boolean = False _
                OrElse wInfo.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" _
                OrElse wInfo.QV2_Glass_GlazingMethodAnswer = "Single Exterior & Interior" _
                OrElse wInfo.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single"
        ' Reached only when none of the three single-glazing answers matched; those answers
        ' exclude on their own without consulting the custom condition.
        If Not bCondition Then
            bCondition = wInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
            If bCondition Then
                ' The CFNotSet flag guards the CustomCondition call so it runs at most once for
                ' this wInfo instance; the result is stored on wInfo and the flag cleared, so a
                ' later read reuses the stored value.
                If wInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    ' The custom condition receives the original SourceWindow wrapped in a
                    ' parameter object, not wInfo, and its Boolean result becomes the exclusion
                    ' decision for this glazing answer.
                    wInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    wInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = wInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' Example: answer "Thermo Exterior Single Interior" with a custom result of False leaves
        ' bCondition False and the instruction kept; any answer outside the four listed also keeps
        ' it.
        If bCondition Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(90584, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Keeps the instruction only for the glazing method "Triple - Sealed Unit"; any other answer
    ''' text, "Unanswered" included, excludes it under rule 67378.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case775(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE775
        Dim wInfo As WindowInfo_WNAIE775 = New WindowInfo_WNAIE775(w)
        'Exclude if ...
        If False _
                OrElse wInfo.QV2_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(67378, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Same rule as case 775, applied through its own window-info type and logged under rule 90569
    ''' instead of 67378.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1136(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE1136
        Dim wInfo As WindowInfo_WNAIE1136 = New WindowInfo_WNAIE1136(w)
        'Exclude if ...
        If False _
                OrElse wInfo.QV2_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(90569, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Excludes on the window's series ID alone, with no question answers involved: series 1, 18,
    ''' 19 or 24 drop the instruction, and any other value keeps it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case871(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE871
        Dim wInfo As WindowInfo_WNAIE871 = New WindowInfo_WNAIE871(w)
        'Exclude if ...
        If False _
                OrElse wInfo.iSeriesID = 1 _
                OrElse wInfo.iSeriesID = 18 _
                OrElse wInfo.iSeriesID = 19 _
                OrElse wInfo.iSeriesID = 24 Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(70254, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Keeps the instruction only when the caulk-mouldings answer is exactly "Yes"; any other text,
    ''' such as "Unanswered", removes it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1049(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE1049
        Dim wInfo As WindowInfo_WNAIE1049 = New WindowInfo_WNAIE1049(w)
        'Exclude if ...
        If False _
                OrElse wInfo.QV2_QualityControlOptions_CaulkMouldingsAnswer <> "Yes" Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(80227, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Runs three stages in order: an unconditional exclusion, an include block that can restore
    ''' the instruction, and a final exclusion that overrides the include. So assembly 52 with "Full
    ''' Lite" is removed whatever the glass answers are.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case473(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE473
        Dim wInfo As WindowInfo_WNAIE473 = New WindowInfo_WNAIE473(w)
        'Exclude if ...
        If True Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(28183, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Include if ...
        If False _
                OrElse wInfo.iPType <> ProductTypes.PartsOnly AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Unanswered") AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Bore No Glass") AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") _
                OrElse wInfo.iPType = ProductTypes.PartsOnly AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Unanswered") AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Bore No Glass") _
                OrElse wInfo.QV5_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass" _
                OrElse wInfo.QV6_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Custom Sidelite Glass " Then
            ' The first two clauses need a real glass family on the side chosen by product type,
            ' rejecting "No Glass", "Unanswered", "Bore No Glass" and the cut-out answer. The last
            ' two restore the instruction on a custom glazing type, whatever the product type or
            ' glass family.
            bIncludeInstruction = True
            AddHistoryLogEntryFilterRule(28204, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add_BOM_Record, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Exclude if ...
        If False _
                OrElse AssemblyID = 52 AndAlso (wInfo.QV8_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") Then
            ' Example: AssemblyID 52, door family "Standard Complete Line" and sidelite option
            ' "Full Lite" give False, then True (rule 28204), then False again (rule 57595), so
            ' the call returns False after three log entries.
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(57595, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Excludes when the glass family on the side chosen by product type is "No Glass"; unlike case
    ''' 250, it keeps the instruction for unanswered or bored answers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case688(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE688
        Dim wInfo As WindowInfo_WNAIE688 = New WindowInfo_WNAIE688(w)
        'Exclude if ...
        If False _
                OrElse wInfo.iPType <> ProductTypes.PartsOnly AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") _
                OrElse wInfo.iPType = ProductTypes.PartsOnly AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(60302, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Same two rules as cases 575 and 574, logged under their own rule numbers 47182 and 57600;
    ''' the "Unanswered" clauses mean a skipped glass question also drops the instruction.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case578(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE578
        Dim wInfo As WindowInfo_WNAIE578 = New WindowInfo_WNAIE578(w)
        'Exclude if ...
        If False _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered") Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(47182, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Exclude if ...
        If False _
                OrElse AssemblyID = 52 AndAlso (wInfo.QV6_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(57600, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Chooses the side by whether ShortDescriptionIDList contains 21 and excludes only on "No
    ''' Glass"; an "Unanswered" family keeps the instruction here, unlike cases 574, 575 and 578.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case26(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE26
        Dim wInfo As WindowInfo_WNAIE26 = New WindowInfo_WNAIE26(w)
        'Exclude if ...
        If False _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(45436, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Default-exclude like case 469: rule 28067 always removes the instruction first, and the
    ''' include block decides whether it comes back.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case471(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE471
        Dim wInfo As WindowInfo_WNAIE471 = New WindowInfo_WNAIE471(w)
        'Exclude if ...
        If True Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(28067, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Include if ...
        If False _
                OrElse wInfo.iPType <> ProductTypes.PartsOnly AndAlso wInfo.QV2_DoorPanel_StandardGlassStrengthAnswer <> "Unanswered" _
                OrElse wInfo.iPType = ProductTypes.PartsOnly Then
            ' Every PartsOnly window is restored, and other windows only when the door standard
            ' glass strength has been answered. Example: a window that is not PartsOnly with
            ' strength "Unanswered" returns False.
            bIncludeInstruction = True
            AddHistoryLogEntryFilterRule(28071, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add_BOM_Record, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        Return bIncludeInstruction
    End Function

    ''' <summary>
    ''' Mirrors case 575 through its own window-info type: exclusion on a "No Glass" or "Unanswered"
    ''' family for the side picked by the value 21, then the assembly-52 "Full Lite" exclusion.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case574(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bIncludeInstruction As Boolean = True
        Dim w As AWindow = SourceWindow

        'populate the WindowInfo object - WNAIE574
        Dim wInfo As WindowInfo_WNAIE574 = New WindowInfo_WNAIE574(w)
        'Exclude if ...
        If False _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") _
                OrElse Not ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") _
                OrElse ShortDescriptionIDList.Contains(21) AndAlso (wInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered") Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(47186, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        'Exclude if ...
        If False _
                OrElse AssemblyID = 52 AndAlso (wInfo.QV6_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") Then
            bIncludeInstruction = False
            AddHistoryLogEntryFilterRule(57593, CType(bIncludeInstruction, String), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Remove_BOM_Records, BomHistoryTargets.BOM_Assembly_Instruction_)
        End If

        ' Returns the last assignment made; with neither block matching, it is still the initial
        ' True and nothing has been logged.
        Return bIncludeInstruction
    End Function

#End Region

End Class
