' Builds the text instruction value for one window part, chosen by PartID, under two instruction
' cases. Each method first reads the window's parent wrapping and grille app into a BOMRule. It
' then wraps the window in a case-specific WindowInfo and runs a fixed series of PartID tests,
' assigning or appending strings and recording each step through the inherited AddHistoryLogEntry
' methods with a rule number. Case 803 returns a category label, switching some labels to an "APS"
' variant when the frame sill-type answer is "All PVC Sill". Case 628 joins literal captions with
' answers read from the current assembly's instructions or window questions. Both methods return
' an empty string when no test matches.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' The tests are separate If blocks, not ElseIf, so a PartID in several sets passes through
    ''' each matching block in order and the last one wins. For example, 283 first gets "Wood" and
    ''' then becomes "WoodAPS" if the sill answer is "All PVC Sill". With that answer, 395 goes
    ''' "ExteriorTrack", "ExteriorTrackAPS", "ExteriorTrack", "ExteriorTrackAPS" and ends as the APS
    ''' label. Each matching block also writes its own history entry.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case803(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        ' Stays empty and is returned as such when PartID is in none of the sets below.
        Dim WindowInstructionValue As String = String.Empty

        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim parentVsaWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleApp As WeltaRia.AGrilleApp = Nothing
        ' SourceWindow must not be Nothing, because its members are read here before any PartID
        ' test.
        parentVsaWrapping = CurrentWindow.ParentWrapping
        grilleApp = CurrentWindow.Grilleapp


        ' currentRule carries the window context into every CSRuleVariableValue call below. Only
        ' its main properties change between those calls.
        Dim currentRule As New BOMRule
        currentRule.Window = CurrentWindow
        currentRule.Wrapping = parentVsaWrapping
        currentRule.GrilleApp = grilleApp
        Dim currentValue As String = String.Empty

        ' Supplies QV2_Frame_SillTypeAnswer, the value handed into each sill-type RuleVariable
        ' below.
        Dim WindowInfo As New WindowInfo_WNPIV803(CurrentWindow)

        If PartID = 344 Then 'Product Label
            currentValue = "ProductLabel"
            WindowInstructionValue = currentValue
            ' Every log call passes the rule number, the value built so far, the three identifiers
            ' and the literal. Each history entry can then be traced to the rule that produced
            ' that value.
            AddHistoryLogEntryStandardValueRule(68560, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ProductLabel")
        End If
        If PartID = 357 Then 'nfrc label
            currentValue = "nfrcLabel"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(70212, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "nfrcLabel")
        End If
        If PartID = 356 Then 'EnergystarLabel
            currentValue = "EnergyStarLabel"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(68559, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "EnergyStarLabel")
        End If
        If PartID = 545 Then ' Sash Lock
            currentValue = "SashLock"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(71742, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "SashLock")
        End If

        ' Of these three IDs, only 283 can be upgraded by the sill-type check that follows.
        If (PartID = 282) OrElse (PartID = 281) OrElse (PartID = 283) Then ' Wood
            currentValue = "Wood"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(68187, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "Wood")
        End If
        ' Runs whether or not PartID is 283, so currentRule is re-stamped at each of these points
        ' and ends holding 82795 after the last one.
        currentRule.SetMainProperties(82792, 0, 0, 0, 803, 0)
        ' AndAlso stops after the PartID test, so the rule variable is evaluated only for part
        ' 283. It must equal "All PVC Sill" exactly to replace "Wood".
        If (PartID = 283) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill" Then
            currentValue = "WoodAPS"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(82792, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "WoodAPS")
        End If
        ' Parts 290, 482 and 354 keep this label for good. The other five can be upgraded by the
        ' next check, and 395 and 480 are matched again in the later exterior-track block.
        If (PartID = 290) OrElse (PartID = 482) OrElse (PartID = 354) OrElse (PartID = 291) OrElse (PartID = 488) OrElse (PartID = 411) OrElse (PartID = 395) OrElse (PartID = 480) Then ' Exterior Track
            currentValue = "ExteriorTrack"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(68188, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ExteriorTrack")
        End If
        ' Stamps rule 82793 before the sill-type check that can replace "ExteriorTrack" with
        ' "ExteriorTrackAPS".
        currentRule.SetMainProperties(82793, 0, 0, 0, 803, 0)
        ' Each clause tests PartID before the rule variable, so at most one CSRuleVariableValue
        ' call happens here. Part 291 with "All PVC Sill" becomes "ExteriorTrackAPS"; with any
        ' other answer it keeps "ExteriorTrack".
        If ((PartID = 291) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 488) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 411) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 395) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 480) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") Then
            currentValue = "ExteriorTrackAPS"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(82793, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ExteriorTrackAPS")
        End If
        ' Part 406 is also an interior track, but it is handled near the end under a different
        ' rule number.
        If (PartID = 355) OrElse (PartID = 412) Then ' Interior Track
            currentValue = "InteriorTrack"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69123, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "InteriorTrack")
        End If


        ' 4. Add Exterior Capping
        If (PartID = 294) OrElse (PartID = 485) OrElse (PartID = 363) OrElse (PartID = 405) OrElse (PartID = 408) Then
            ' Unlike the track and interior-capping sets, these parts have no APS variant.
            currentValue = "ExteriorCapping"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(68190, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ExteriorCapping")
        End If
        ' 5. Add Interior Capping
        If (PartID = 295) OrElse (PartID = 484) OrElse (PartID = 438) OrElse (PartID = 487) OrElse (PartID = 381) _
            OrElse (PartID = 486) Then
            ' Five of these six IDs are rechecked below. Part 295 always stays "InteriorCapping".
            currentValue = "InteriorCapping"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(68558, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "InteriorCapping")
        End If

        ' Stamps rule 82794 for the interior-capping sill check. Parts 438, 487, 381, 486 and 484
        ' already hold "InteriorCapping" from the block above, so a match only replaces that
        ' label.
        currentRule.SetMainProperties(82794, 0, 0, 0, 803, 0)
        If ((PartID = 438) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 487) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 381) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 486) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 484) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") Then
            currentValue = "InteriorCappingAPS"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(82794, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "InteriorCappingAPS")
        End If

        'Add Anti-Lift
        If (PartID = 308) Then
            ' The hyphen is part of the returned value, unlike the other labels, which are joined
            ' words.
            currentValue = "Anti-Lift"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(68189, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "Anti-Lift")
        End If


        If (PartID = 345) Then 'Stop
            currentValue = "Stop"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69204, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "Stop")
        End If
        If (PartID = 302) OrElse (PartID = 301) OrElse (PartID = 300) OrElse (PartID = 441) OrElse (PartID = 489) _
            OrElse (PartID = 490) OrElse (PartID = 491) Then 'Dust Plug
            ' All seven dust-plug IDs share the single rule 68186.
            currentValue = "DustPlug"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(68186, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "DustPlug")
        End If


        If (PartID = 380) OrElse (PartID = 299) Then 'Fixed Panel Support
            currentValue = "FixedPanelSupport"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69130, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "FixedPanelSupport")
        End If
        If (PartID = 492) OrElse (PartID = 526) Then 'Foot Lock
            currentValue = "FootLock"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69470, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "FootLock")
        End If
        If PartID = 376 Then 'Screen Track
            currentValue = "ScreenTrack"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(73425, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ScreenTrack")
        End If
        If (PartID = 399) OrElse (PartID = 398) Then 'Bumper
            currentValue = "Bumper"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69127, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "Bumper")
        End If
        If (PartID = 425) OrElse (PartID = 396) Then 'HP Keeper
            currentValue = "HPKeeper"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69466, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "HPKeeper")
        End If
        If PartID = 66 Then 'Screen Keeper
            currentValue = "ScreenKeeper"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69467, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ScreenKeeper")
        End If
        If PartID = 401 Then 'Setting Block
            currentValue = "SettingBlock"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69129, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "SettingBlock")
        End If

        ' 16. Add Security Bar
        If (PartID = 521 OrElse PartID = 544) Then
            ' The value is set before the history comment. The entry logged under rule 69898
            ' therefore records "SecurityBar".
            currentValue = "SecurityBar"
            ' New History
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(69898, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "SecurityBar")
        End If

        ' A second exterior-track rule, 70687. For 395 and 480 it overwrites any APS label set
        ' earlier, which is why the sill check is repeated right after. Part 407 is matched only
        ' here.
        If (PartID = 395) OrElse (PartID = 480) OrElse (PartID = 407) Then 'Exterior Track
            currentValue = "ExteriorTrack"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(70687, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ExteriorTrack")
        End If
        ' The final stamp before the repeated sill check; currentRule is left with rule 82795.
        currentRule.SetMainProperties(82795, 0, 0, 0, 803, 0)
        ' Restores the APS label for 395 and 480 after the block above reset it. Without this
        ' check, those parts could never end as "ExteriorTrackAPS".
        If ((PartID = 395) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") _
            OrElse ((PartID = 480) AndAlso CSRuleVariableValue(currentRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill") Then
            currentValue = "ExteriorTrackAPS"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(82795, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "ExteriorTrackAPS")
        End If

        ' Gives part 406 the same "InteriorTrack" label as 355 and 412, but logs it under rule
        ' 70688.
        If PartID = 406 Then 'Interior Track
            currentValue = "InteriorTrack"
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(70688, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "InteriorTrack")
        End If


        ' Holds the value of the last matching block, or String.Empty if none matched.
        Return WindowInstructionValue
    End Function

    ''' <summary>
    ''' Every PartID tested here is distinct, so at most one block runs. Each block starts with "="
    ''' to set the first fragment, then uses "+=" for the rest. Each history entry therefore records
    ''' the string built so far, not just the new fragment. The first step is logged as Get,
    ''' appended literals as Include, and appended lookups as Use.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case628(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim WindowInstructionValue As String = String.Empty

        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim parentVsaWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleApp As WeltaRia.AGrilleApp = Nothing
        parentVsaWrapping = CurrentWindow.ParentWrapping
        grilleApp = CurrentWindow.Grilleapp


        Dim currentRule As New BOMRule
        currentRule.Window = CurrentWindow
        currentRule.Wrapping = parentVsaWrapping
        currentRule.GrilleApp = grilleApp
        Dim currentValue As String = String.Empty

        ' WindowInfo is used only by the helper methods for parts 79, 330 and 331. It is built on
        ' every call even so.
        Dim WindowInfo As New WindowInfo_WNPIV628(CurrentWindow)
        ' boml ties each lookup below to this window, assembly and part. All the question,
        ' instruction and custom-value readers receive it.
        Dim boml As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)

        'Notched Frame  27  >>  In 51985
        If PartID = 10 Then
            ' Part 10 becomes "NOTCHED FOR: " followed by the display name of the window's
            ' Frame/Frame Thickness answer.
            currentValue = "NOTCHED FOR: "
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(51985, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "NOTCHED FOR: ")
            ' Reads the answer's display name from the window question, not from another assembly
            ' instruction as the other lookups here do.
            currentValue = GetWindowQuestionCurrentAnswerDisplayName(boml, "Frame", "Frame Thickness")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(51986, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Question Current Answer Display Name (Window)", "Frame", "Frame Thickness")
        End If

        If PartID = 244 Then
            ' Gets a named custom value for the end-of-jamb machining. If it returns A and the
            ' current assembly's Sill Type is B, the result is "A / Sill Type: B".
            currentValue = CustomBOMValue("GetEndOfJambMachining", New CustomBOMValueParam(boml))
            WindowInstructionValue = currentValue
            AddHistoryLogEntryCustomFunctionRule(51987, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "GetEndOfJambMachining")
            currentValue = " / Sill Type: "
            WindowInstructionValue += currentValue
            ' Logged as Include because it extends the string started above rather than starting
            ' it.
            AddHistoryLogEntryStandardValueRule(54339, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, BomHistoryTargets.Transaction, " / Sill Type: ")
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Sill Type")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(54340, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Sill Type")
        End If

        'Sweep Bracket  50
        'Type: Flat
        'Left - Notched for Sweep Left Notch
        'Right - Notched for Sweep Right Notch
        If PartID = 29 Then
            ' The two trailing spaces are part of the literal. Part 29 yields "TYPE :  " + sweep
            ' type + " / LT: " + left notch + " / RT: " + right notch, each read from the current
            ' assembly.
            currentValue = "TYPE :  "
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(51992, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "TYPE :  ")
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Sweep Type")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(51993, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Sweep Type")
            currentValue = " / LT: "
            WindowInstructionValue += currentValue
            ' The rule numbers in this block are not in step order. Each one identifies its own
            ' fragment, so they must stay paired with their lines.
            AddHistoryLogEntryStandardValueRule(51988, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, BomHistoryTargets.Transaction, " / LT: ")
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Sweep Left Notch")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(51989, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Sweep Left Notch")
            currentValue = " / RT: "
            WindowInstructionValue += currentValue
            AddHistoryLogEntryStandardValueRule(51991, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, BomHistoryTargets.Transaction, " / RT: ")
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Sweep Right Notch")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(51990, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Sweep Right Notch")
        End If

        ' 39
        If PartID = 79 Then
            ' Passes the still-empty WindowInstructionValue, rule context, WindowInfo and boml to
            ' the helper and takes its return value as the result.
            WindowInstructionValue = GetWindowPartInstructionValue_Case628_R56218(AssemblyID, PartID, InstructionID, WindowInstructionValue, currentRule, WindowInfo, boml)
        End If

        ' 41; ASTRAGAL RULES
        If PartID = 53 Then
            ' Part 53 yields "Type: " + post aluminum type + "- Length: " + astragal height. There
            ' is no space before the dash.
            currentValue = "Type: "
            WindowInstructionValue = currentValue
            AddHistoryLogEntryStandardValueRule(54342, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "Type: ")
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Post Aluminum Type")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(54343, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Post Aluminum Type")
            currentValue = "- Length: "
            WindowInstructionValue += currentValue
            AddHistoryLogEntryStandardValueRule(54344, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, BomHistoryTargets.Transaction, "- Length: ")
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Astragal Height")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(54345, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Astragal Height")
        End If
        If PartID = 331 OrElse PartID = 330 Then ' 48 - 49
            ' Parts 330 and 331 share one helper, which receives the same arguments as the part-79
            ' helper.
            WindowInstructionValue = GetWindowPartInstructionValue_Case628_R56227(AssemblyID, PartID, InstructionID, WindowInstructionValue, currentRule, WindowInfo, boml)
        End If

        'Kick Plate       51
        'Kick Panel Width x Kick Panel Height
        If PartID = 271 Then
            ' The kick plate value starts with the width, so the first fragment here is a lookup
            ' rather than a literal caption.
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Kick Panel Width")
            WindowInstructionValue = currentValue
            AddHistoryLogEntryVirtualFunctionRule(56324, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Get, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Kick Panel Width")
            ' The doubled quote inside the VB literal yields an inch mark, so width 30 and height
            ' 20 give 30" X 20.
            currentValue = """ X "
            WindowInstructionValue += currentValue
            AddHistoryLogEntryStandardValueRule(56325, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Include, BomHistoryTargets.Transaction, """ X ")
            currentValue = GetOtherAssemblyInstructionValue(boml, "Current Assembly", "Kick Panel Height")
            WindowInstructionValue += currentValue
            AddHistoryLogEntryVirtualFunctionRule(56326, WindowInstructionValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Use, BomHistoryTargets.Transaction, "Get Other Assembly Instruction Value", "Current Assembly", "Kick Panel Height")
        End If
        ' Returns the single matching block's result, or String.Empty for any other PartID.
        Return WindowInstructionValue
    End Function
End Class
