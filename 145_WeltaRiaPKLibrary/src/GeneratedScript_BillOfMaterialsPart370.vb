' Computes string values for bill-of-materials instructions of a window, with one private function
' per instruction case, each building its result from rule blocks run in a fixed order. Each case
' function wraps the source window, its parent wrapping and its grille app in a BOMRule, creates a
' per-call WindowInfo object and BOMLookupRoutineAttributes, and then runs blocks that replace the
' whole result, append a suffix, or change it arithmetically. Conditions come from question
' answers read through CSRuleVariableValue and from custom conditions whose Boolean results are
' cached on the WindowInfo object through paired CFNotSet_/CF_ fields, so later checks in the same
' call reuse the first evaluation. Every block that fires passes its rule number, the value so far
' and its argument to an AddHistoryLogEntry method. Case489 filters on assembly ID and hands the
' work to a helper that parses, subtracts and re-formats a frame height.
Imports System.Math
Imports ZALDETIA.DataAccess
Imports ZALDETIA.DataCommon.UnitsConversion


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds a code string for the window: a base code chosen by several set blocks, where each
    ''' later match replaces the earlier value, followed by suffixes that add blocks append. Worked
    ''' trace: a Fixed unit answered "PVC Direct Set" and Outswing, with neither sill answer and
    ''' AcI621Csa false, goes "MO", then "FX" (the answer is not Unanswered, Steel Sidelite or Full
    ''' Lite), then "MO" again, then "MO-OS-2", then "MO-OS-2-CH".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case580(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' The function name doubles as the return variable; the empty start matters only to the
        ' first block, which always fires, and every later set block overwrites it.
        GetWindowInstructionValue_Case580 = String.Empty

        Dim oWin As WeltaRia.AWindow = SourceWindow 'A1 the current Window
        Dim oWndWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWndApp As WeltaRia.AGrilleApp = Nothing
        ' If SourceWindow is Nothing, this member access throws NullReferenceException before any
        ' rule runs.
        oWndWrapping = oWin.ParentWrapping '    Get the parent Wrapping of the Window oWin
        oWndApp = oWin.Grilleapp '           Get the parent GrilleApp of the Window oWin
        ' oRule bundles the window with its wrapping and grille app and is passed to every
        ' CSRuleVariableValue call below, so these assignments must come before the first rule
        ' block.
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWndWrapping
        oRule.GrilleApp = oWndApp

        Dim sRuleContribution As String = String.Empty
        Dim readyToExecute As Boolean

        ' windowInfo is created fresh on each call, so the custom-condition results cached on it
        ' last only for this call and are not shared with other instruction cases.
        Dim windowInfo As New WindowInfo_WNAIV580(oWin)
        ' oAttributes carries the window and assembly ID into each CustomCondition call through
        ' CustomBOMValueConditionParam.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) '   WARNING: This Is Not recommended practice !!!

        ' The flag is forced True, so this block always runs and "MO" is the fallback result when
        ' no later set block matches.
        readyToExecute = True 'Flag set to true indicates that the Instruction should be executed
        If readyToExecute Then '                Assembly "Plastic Set", Instruction "Set Mulling Option"

            sRuleContribution = "MO"

            GetWindowInstructionValue_Case580 = sRuleContribution

            ' The rule number is the record of which block fired; in this function set blocks log
            ' ActionAppend and suffix blocks log ActionAdd.
            AddHistoryLogEntryStandardValueRule(47326, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, _
                                                 "MO" _
                                                 )

        End If '                                         End Variable Instruction Block

        ' SetMainProperties receives the same rule number as the history entry of the block it
        ' guards, before the answers are read through oRule.
        oRule.SetMainProperties(50080, 0, 580, 0, 0, 0)
        ' The first FX path is built in steps: a Fixed product type with an answer other than
        ' Unanswered, Steel Sidelite and Full Lite; AndAlso short-circuits, so later answer reads
        ' are skipped once a step fails.
        readyToExecute = (windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered")

        readyToExecute = readyToExecute AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite")

        readyToExecute = readyToExecute AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) <> "Full Lite")

        ' OrElse adds a second path: a Fixed unit with a negative sidelite call width and a Cut
        ' Slab sidelite slab answer also gets "FX"; when the first path already holds, this path
        ' is not evaluated.
        readyToExecute = readyToExecute OrElse _
                         (((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (windowInfo.DV3_SideliteCallWidthValue < 0)) AndAlso _
                         CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, windowInfo.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab")

        ' Replaces the whole value, discarding the "MO" fallback.
        If readyToExecute Then ' Directly Set the Window to the "FX"

            sRuleContribution = "FX"

            GetWindowInstructionValue_Case580 = sRuleContribution

            AddHistoryLogEntryStandardValueRule(50080, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "FX")

        End If

        oRule.SetMainProperties(74928, 0, 580, 0, 0, 0)
        ' "PVC Direct Set" also passes the first FX path, so for that answer this block overwrites
        ' "FX" back to "MO"; moving it above the FX block would change the result.
        readyToExecute = (windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")

        If readyToExecute Then ' Directly Set the Window to the "MO"

            sRuleContribution = "MO"

            GetWindowInstructionValue_Case580 = sRuleContribution

            AddHistoryLogEntryStandardValueRule(74928, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "MO")

        End If

        oRule.SetMainProperties(56275, 0, 580, 0, 0, 0)
        ' DS needs both the Full Lite answer and custom condition AcI621Cfd; the condition is
        ' evaluated only when the answer matches, because the inner block is skipped otherwise.
        readyToExecute = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "Full Lite")

        If readyToExecute Then
            ' The CFNotSet_ flag guards a one-time evaluation; once it is cleared, later reads use
            ' the cached CF_ value.
            If windowInfo.CFNotSet_AcI621Cfd Then
                windowInfo.CF_AcI621Cfd = CustomCondition("AcI621Cfd", New CustomBOMValueConditionParam(oAttributes))
                windowInfo.CFNotSet_AcI621Cfd = False
            End If
            ' If AcI621Cfd is false, readyToExecute drops to False and the value set earlier
            ' stays.
            readyToExecute = windowInfo.CF_AcI621Cfd
        End If

        If readyToExecute Then ' Directly Set the Window to the "DS"

            sRuleContribution = "DS"

            GetWindowInstructionValue_Case580 = sRuleContribution

            AddHistoryLogEntryStandardValueRule(56275, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "DS")

        End If

        ' AcI621Csa is evaluated here without any precondition, so the same checks further down
        ' find the flag already cleared and reuse this result.
        If windowInfo.CFNotSet_AcI621Csa Then
            windowInfo.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
            windowInfo.CFNotSet_AcI621Csa = False
        End If
        ' SA depends on no question answer, only on this custom condition, and it overwrites any
        ' earlier set value such as "DS" or "FX".
        readyToExecute = windowInfo.CF_AcI621Csa

        If readyToExecute Then ' Directly Set the Window to the "SA"

            sRuleContribution = "SA"

            GetWindowInstructionValue_Case580 = sRuleContribution

            AddHistoryLogEntryStandardValueRule(50445, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "SA")

        End If

        ' This block appends rather than replaces, so "-OS-2" goes onto whatever base code is
        ' current at this point.
        oRule.SetMainProperties(47351, 0, 580, 0, 0, 0)
        readyToExecute = (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, windowInfo.QV6_UnitType_SwingOrientationAnswer, RuleSections.None, "Unit Type", "Swing Orientation")) = "Outswing")

        If readyToExecute Then ' Directly Add the Window to the "-OS-2"

            sRuleContribution = "-OS-2"

            ' A sill block further down replaces the whole string, so with a Handicapped or
            ' Plywood Sill answer the "-OS-2" suffix does not survive and the result starts over
            ' at "CO".
            GetWindowInstructionValue_Case580 &= sRuleContribution

            AddHistoryLogEntryStandardValueRule(47351, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAdd, BomHistoryTargets.Remake, "-OS-2")

        End If

        oRule.SetMainProperties(47345, 0, 580, 0, 0, 0)
        ' Handicapped and Plywood Sill each set "CO"; one answer cannot equal both, so at most one
        ' of these two blocks fires.
        readyToExecute = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_SillTypeAnswer", RuleVariableTypes.Question, windowInfo.QV8_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Handicapped")

        If readyToExecute Then ' Directly Set the Window to the "CO"

            sRuleContribution = "CO"

            GetWindowInstructionValue_Case580 = sRuleContribution

            AddHistoryLogEntryStandardValueRule(47345, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "CO")

        End If

        oRule.SetMainProperties(60320, 0, 580, 0, 0, 0)
        readyToExecute = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_SillTypeAnswer", RuleVariableTypes.Question, windowInfo.QV8_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Plywood Sill")

        If readyToExecute Then ' Directly Set the Window to the "CO"

            sRuleContribution = "CO"

            GetWindowInstructionValue_Case580 = sRuleContribution

            AddHistoryLogEntryStandardValueRule(60320, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "CO")

        End If

        ' The flag was cleared when AcI621Csa was first evaluated, so this reuses the cached
        ' result.
        If windowInfo.CFNotSet_AcI621Csa Then
            windowInfo.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
            windowInfo.CFNotSet_AcI621Csa = False
        End If
        readyToExecute = windowInfo.CF_AcI621Csa

        ' The "-L" suffix needs both AcI621Csa and AcI621Clt; AcI621Clt is evaluated only when
        ' AcI621Csa holds.
        If readyToExecute Then
            If windowInfo.CFNotSet_AcI621Clt Then
                windowInfo.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomBOMValueConditionParam(oAttributes))
                windowInfo.CFNotSet_AcI621Clt = False
            End If
            readyToExecute = windowInfo.CF_AcI621Clt
        End If

        ' Because AcI621Csa also sets "SA", a window that gets "-L" has a base of "SA" or "CO",
        ' for example "SA-OS-2-L".
        If readyToExecute Then ' Directly Add the Window to the "-L"

            sRuleContribution = "-L"

            GetWindowInstructionValue_Case580 &= sRuleContribution

            AddHistoryLogEntryStandardValueRule(50447, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAdd, BomHistoryTargets.Remake, "-L")

        End If

        If windowInfo.CFNotSet_AcI621Csa Then
            windowInfo.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
            windowInfo.CFNotSet_AcI621Csa = False
        End If
        readyToExecute = windowInfo.CF_AcI621Csa

        ' "-R" follows the same pattern with AcI621Crt, so a window meeting both side conditions
        ' gets "-L-R" appended in that order.
        If readyToExecute Then
            If windowInfo.CFNotSet_AcI621Crt Then
                windowInfo.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomBOMValueConditionParam(oAttributes))
                windowInfo.CFNotSet_AcI621Crt = False
            End If
            readyToExecute = windowInfo.CF_AcI621Crt
        End If

        If readyToExecute Then ' Directly Add the Window to the "-R"

            sRuleContribution = "-R"

            GetWindowInstructionValue_Case580 &= sRuleContribution

            AddHistoryLogEntryStandardValueRule(50449, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAdd, BomHistoryTargets.Remake, "-R")

        End If

        ' The "-CH" condition is an OR of eight paths: a non-Fixed unit with a Cut Slab door
        ' panel, a Fixed unit with a negative call height and a Cut Slab sidelite slab, or a Fixed
        ' unit whose sidelite option is 1/2 Lite, 3/4 Lite, 53, 64, Other or PVC Direct Set.
        oRule.SetMainProperties(62218, 0, 580, 0, 0, 0)
        readyToExecute = (windowInfo.iPType <> ProductTypes.Fixed) AndAlso _
                            (CSRuleVariableValue(oRule, New RuleVariable("QV10_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, windowInfo.QV10_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.None, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab")

        ' This path tests the call height, whereas the FX block above tests the sidelite call
        ' width.
        readyToExecute = readyToExecute OrElse _
                         (((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (windowInfo.DV11_CallHeightValue < 0)) AndAlso _
                         CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.Question, windowInfo.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab")

        ' Each OrElse step short-circuits, so once one path matches, the remaining answer reads
        ' are skipped.
        readyToExecute = readyToExecute OrElse _
                         ((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite"))

        readyToExecute = readyToExecute OrElse _
                         ((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite"))

        readyToExecute = readyToExecute OrElse _
                         ((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "53"))

        readyToExecute = readyToExecute OrElse _
                         ((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "64"))

        readyToExecute = readyToExecute OrElse _
                         ((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "Other"))

        readyToExecute = readyToExecute OrElse _
                         ((windowInfo.iPType = ProductTypes.Fixed) AndAlso _
                         (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.None, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set"))

        ' This is the last block, so "-CH" always ends the string when added; for example, a Fixed
        ' unit answered "Other" and Outswing, with AcI621Csa and AcI621Clt true, ends as
        ' "SA-OS-2-L-CH".
        If readyToExecute Then ' Directly Add the Window to the "-CH"

            sRuleContribution = "-CH"

            GetWindowInstructionValue_Case580 &= sRuleContribution

            AddHistoryLogEntryStandardValueRule(62218, GetWindowInstructionValue_Case580, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAdd, BomHistoryTargets.Remake, "-CH")

        End If

    End Function

    ''' <summary>
    ''' Returns the swing orientation for the window: the current answer's display name by default,
    ''' replaced by the value LookupAttribute gives for the answer when custom condition
    ''' IsClientFrench holds.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case44(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case44 = String.Empty

        Dim oWin As WeltaRia.AWindow = SourceWindow 'A1 the current Window
        Dim oWndWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWndApp As WeltaRia.AGrilleApp = Nothing
        oWndWrapping = oWin.ParentWrapping '    Get the parent Wrapping of the Window oWin
        oWndApp = oWin.Grilleapp '           Get the parent GrilleApp of the Window oWin
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWndWrapping
        oRule.GrilleApp = oWndApp

        Dim sLookup As String = String.Empty
        Dim rc As String = ""
        Dim readyToExecute As Boolean

        Dim windowInfo As New WindowInfo_WNAIV44(oWin)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) '   WARNING: This Is Not recommended practice !!!

        ' Always runs, so the display name is the result whenever the lookup block below is
        ' skipped.
        readyToExecute = True 'Flag set to true indicates that the Instruction should be executed
        If readyToExecute Then '                Assembly "Custom Shutter Frame Swing French", Instruction "Get Question Current Answer Display Name (Window)"

            ' Reads the display name for section "Unit Type" and question "Swing Orientation"
            ' through oAttributes rather than through oRule.
            sLookup = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Unit Type", "Swing Orientation")

            GetWindowInstructionValue_Case44 = sLookup

            'Code from the GetQuestionCurrentAnswerDisplayName Rule Function starts here
            'Questions Asked in Rule Function:
            ' "What is the parent Section for the Question you want to GetCurrentAnswerDisplayName for ?  "
            ' "What is the Name of the Question ?  "

            AddHistoryLogEntryVirtualFunctionRule _
                     (5431, GetWindowInstructionValue_Case44, AssemblyID, InstructionID, -1, -1, _
                     BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, _
                     "Get Question Current Answer Display Name (Window)", _
                     "Unit Type", _
                     "Swing Orientation" _
                     )

        End If '                                         End Variable Instruction Block

        ' The rule number set here matches the lookup history entry below.
        oRule.SetMainProperties(28327, 0, 44, 0, 0, 0)
        ' IsClientFrench is evaluated at most once per call through the CFNotSet_ flag on
        ' windowInfo.
        If windowInfo.CFNotSet_IsClientFrench Then
            windowInfo.CF_IsClientFrench = CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(oAttributes))
            windowInfo.CFNotSet_IsClientFrench = False
        End If
        readyToExecute = windowInfo.CF_IsClientFrench

        If readyToExecute Then '                Assembly "Custom Shutter Frame Swing French", Instruction "Add Window to Lookup Table"

            ' Lookup properties are applied to oRule before the answer is read; the number and
            ' name match the "270" key and the history label used below.
            oRule.SetLookupProperties(236, 270, "Frame Swing French")

            ' Unlike the display-name call above, this reads the answer value itself, which
            ' becomes the lookup key; it passes RuleSections.Unit_Type where the other reads in
            ' this file pass None.
            rc = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, windowInfo.QV2_UnitType_SwingOrientationAnswer, RuleSections.Unit_Type, "Unit Type", "Swing Orientation"))

            ' DirectCast requires this object to be a WeltaRia.VSAPKLibrary at run time, or
            ' InvalidCastException is thrown; the lookup result then replaces the display name
            ' outright, even if it is empty.
            sLookup = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(rc, String.Empty, String.Empty, "270")

            GetWindowInstructionValue_Case44 = sLookup

            'Code from AddWindowToLookupTable Rule Function starts here 

            AddHistoryLogEntryLookupTableRule(28327, GetWindowInstructionValue_Case44, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "Frame Swing French")

        End If '                                         End Variable Instruction Block

    End Function

    ''' <summary>
    ''' Computes a frame height value, but only for assembly IDs 29, 48, 49, 164, 165 and 166; for
    ''' any other assembly the result stays empty and no history is logged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case489(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case489 = String.Empty

        Dim oWin As WeltaRia.AWindow = SourceWindow 'A1 the current Window
        Dim oWndWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWndApp As WeltaRia.AGrilleApp = Nothing
        oWndWrapping = oWin.ParentWrapping '    Get the parent Wrapping of the Window oWin
        oWndApp = oWin.Grilleapp '           Get the parent GrilleApp of the Window oWin
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWndWrapping
        oRule.GrilleApp = oWndApp

        Dim readyToExecute As Boolean

        ' windowInfo is handed to the helper as winProps, which caches custom-condition results on
        ' it.
        Dim windowInfo As New WindowInfo_WNAIV489(oWin)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID) '   WARNING: This Is Not recommended practice !!!

        readyToExecute = AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166

        ' The still-empty result is passed in as the starting value; the helper overwrites it in
        ' its first step, so that empty string is never parsed.
        If readyToExecute Then

            'Render code from Instruction "Get Rule Contribution" of Assembly: "Plastic Grille Linered"
            GetWindowInstructionValue_Case489 = GetWindowInstructionValue_Case489_R66006(AssemblyID, InstructionID, GetWindowInstructionValue_Case489, oRule, windowInfo, oAttributes)

        End If

    End Function

    ''' <summary>
    ''' Starts from the value DecreaseWindowDimensionValue returns for "Frame Height" and "1.6875",
    ''' then subtracts 0.75 when AcI674Cas is false or 1.125 when it is true, and a further 0.25 for
    ''' an Outswing unit. Worked: if that call returns "50", a false condition with Outswing gives
    ''' 50 - 0.75 - 0.25 = 49, and a true condition without Outswing gives 48.875.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case489_R66006(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV489, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' The incoming rc stands as the result only until the first block overwrites it.
        GetWindowInstructionValue_Case489_R66006 = rc

        Dim param As String
        ' Arithmetic is in Single precision; 0.75, 1.125 and 0.25 are exact binary fractions, but
        ' other inputs may round.
        Dim rcS, arg As Single

        ' If True makes this block unconditional, unlike the custom-condition blocks after it.
        If True Then 'Assembly "Plastic Grille Linered", Instruction "Decrease Dimension Value (Window)"

            rc = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "1.6875") '                                                        

            GetWindowInstructionValue_Case489_R66006 = rc

            ' Render the Decrease Dimension Value (Window) Function Inline starts here
            ' Questions Asked During History Capture:
            '   "By what value should the Linered Grilles Frame Height be Decreased ?  "

            AddHistoryLogEntryVirtualFunctionRule _
                     (28695, GetWindowInstructionValue_Case489_R66006, AssemblyID, InstructionID, -1, -1, _
                     BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, _
                     "Decrease Dimension Value (Window)", _
                     "Frame Height", _
                     "1.6875" _
                     )

        End If '                                         End Variable Instruction Block

        ' AcI674Cas is evaluated once; the later check finds the flag cleared and reuses the
        ' value, so exactly one of the 0.75 and 1.125 blocks runs.
        If winProps.CFNotSet_AcI674Cas Then
            winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI674Cas = False
        End If

        If Not winProps.CF_AcI674Cas Then '  Instruction "Subtract from Frame Height"

            ' The subtraction runs only when both rc and param parse as Single; an rc that does
            ' not parse is kept as it is, except that an empty rc becomes an error text built from
            ' m_sError with this rule number and "subtract from", and later blocks then see that
            ' text.
            param = "0.75" '                                                        Validate rc and param    
            If FormatAsSingle(rc, rcS) Then
                If FormatAsSingle(param, arg) Then
                    rcS -= arg '                                                    Execute the Function
                    rc = SingleToString(rcS)
                Else
                    rc = param
                End If
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "61342", "subtract from")
            End If '                                                                Add history to the History Collection

            ' History is logged whether or not the subtraction happened, carrying the resulting rc
            ' and ActionChangeAppend.
            AddHistoryLogEntryStandardValueRule _
                    (61342, rc, AssemblyID, InstructionID, -1, -1, _
                     BomHistoryActions.ActionChangeAppend, _
                     BomHistoryTargets.Remake, _
                     "0.75" _
                     )
        End If

        If winProps.CFNotSet_AcI674Cas Then
            winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI674Cas = False
        End If

        ' Mirrors the block above with 1.125; the two conditions are complements of the same
        ' cached value.
        If winProps.CF_AcI674Cas Then '  Instruction "Subtract from Frame Height"

            param = "1.125" '                                                       Validate rc and param    
            If FormatAsSingle(rc, rcS) Then
                If FormatAsSingle(param, arg) Then
                    rcS -= arg '                                                    Execute the Function
                    rc = SingleToString(rcS)
                Else
                    rc = param
                End If
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "61343", "subtract from")
            End If '                                                                Add history to the History Collection

            AddHistoryLogEntryStandardValueRule _
                    (61343, rc, AssemblyID, InstructionID, -1, -1, _
                     BomHistoryActions.ActionChangeAppend, _
                     BomHistoryTargets.Remake, _
                     "1.125" _
                     )
        End If

        ' oRule arrives from the caller without main properties; they are set here so the Outswing
        ' answer is read under the same rule number logged below.
        oRule.SetMainProperties(61341, 0, 489, 0, 0, 0)

        ' Only the exact answer "Outswing" triggers the extra 0.25.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.None, "Unit Type", "Swing Orientation")) = "Outswing" Then '  Instruction "Subtract from Frame Height"

            param = "0.25" '                                                        Validate rc and param    
            If FormatAsSingle(rc, rcS) Then
                If FormatAsSingle(param, arg) Then
                    rcS -= arg '                                                    Execute the Function
                    rc = SingleToString(rcS)
                Else
                    rc = param
                End If
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "61341", "subtract from")
            End If '                                                                Add history to the History Collection

            AddHistoryLogEntryStandardValueRule _
                    (61341, rc, AssemblyID, InstructionID, -1, -1, _
                     BomHistoryActions.ActionChangeAppend, _
                     BomHistoryTargets.Remake, _
                     "0.25" _
                     )
        End If

        ' Returns the running rc, which includes every subtraction that fired.
        GetWindowInstructionValue_Case489_R66006 = rc

    End Function

    ''' <summary>
    ''' Always returns "Yes" and logs one history entry; no condition or window data affects the
    ''' result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case960(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case960 = String.Empty

        Dim oWin As WeltaRia.AWindow = SourceWindow 'A1 the current Window
        Dim oWndWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWndApp As WeltaRia.AGrilleApp = Nothing
        oWndWrapping = oWin.ParentWrapping '    Get the parent Wrapping of the Window oWin
        oWndApp = oWin.Grilleapp '           Get the parent GrilleApp of the Window oWin
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWndWrapping
        oRule.GrilleApp = oWndApp

        Dim sVariableValue As String = String.Empty
        Dim readyToExecute As Boolean

        readyToExecute = True 'Flag set to true indicates that the Instruction should be executed
        If readyToExecute Then ' Assembly "TestTypeForAssembly", Instruction "TestClone"

            sVariableValue = "Yes"
            GetWindowInstructionValue_Case960 = sVariableValue
            AddHistoryLogEntryStandardValueRule(73289, GetWindowInstructionValue_Case960, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "Yes")

        End If '                                         End Variable Instruction Block

    End Function

    ''' <summary>
    ''' Always returns "Test1" and logs one history entry; the result does not depend on the window.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case692(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case692 = String.Empty

        Dim oWin As WeltaRia.AWindow = SourceWindow 'A1 the current Window
        Dim oWndWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWndApp As WeltaRia.AGrilleApp = Nothing
        oWndWrapping = oWin.ParentWrapping '    Get the parent Wrapping of the Window oWin
        oWndApp = oWin.Grilleapp '           Get the parent GrilleApp of the Window oWin
        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWndWrapping
        oRule.GrilleApp = oWndApp

        Dim sVariableValue As String = String.Empty
        Dim readyToExecute As Boolean

        readyToExecute = True 'Flag set to true indicates that the Instruction should be executed
        If readyToExecute Then ' Assembly "FakeBOMStringAssemblyRuleTest", Instruction "FakeDupe"

            sVariableValue = "Test1"
            GetWindowInstructionValue_Case692 = sVariableValue
            AddHistoryLogEntryStandardValueRule(60307, GetWindowInstructionValue_Case692, AssemblyID, InstructionID, _
                                                 -1, -1, BomHistoryActions.ActionAppend, BomHistoryTargets.Remake, "Test1")

        End If '                                         End Variable Instruction Block

    End Function

End Class
