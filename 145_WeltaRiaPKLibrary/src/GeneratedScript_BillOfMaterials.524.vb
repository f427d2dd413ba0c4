' Computes the string value of a bill-of-materials part for one window, assembly and part, with a
' separate function per case number. Each function starts from an empty result and checks its
' rules in a fixed order. A matching rule either sets the result to a constant or a window
' question or dimension value, or changes the current number with add, divide or multiply. Each
' rule that fires records a history entry with its action and operand. The case 592 function
' passes the result through nested helper functions; each takes it by value and returns the new
' value. The helpers share one BOMRule, and SetMainProperties is called on it before each
' condition is evaluated.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface
Imports ZALDETIA.Foundation.Utility
Imports WeltaRia.Interface.ParadigmService

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Sets the result from up to three window question float values, one for each condition that
    ''' holds. The conditions are checked in order and each match replaces the result, so "Glass
    ''' Scrap Amount" wins when all three hold. The result stays empty when none holds.
    ''' </summary>
    Private Function GetWindowPartValue_Case600(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oRule As BOMRule
        oGrilleApp = Nothing

        ' Get the wrapping and assembly information
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        ' Load some window info into a BomRule object
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Return value: The default is an empty string (i.e. do nothing).

        Dim bMiscBool As Boolean
        Dim winProps As WindowInfo_WNPV600 = New WindowInfo_WNPV600(oWin)
        Dim colLookupArgs As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim sCurrentFloatValue As String = ""

        '==== actions ====
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            ' CustomCondition runs only while the NotSet flag is still true; afterwards the stored
            ' flag on winProps is reused, so this instance evaluates each named condition at most
            ' once.
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(colLookupArgs))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        bMiscBool = winProps.CF_DoesAssemblyNameContainInteriorRow
        ' Overwrites rather than combines: the exterior check below can replace this value.
        If bMiscBool Then
            sCurrentFloatValue = GetWindowQuestionCurrentFloatValue(colLookupArgs, "Glass", "Interior Panel Glass Scrap Amount")
            rc = sCurrentFloatValue
            ' Logs the rule with the value just taken from the question, which may itself be
            ' empty.
            AddHistoryLogEntryVirtualFunctionRule(84880, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "Get Question Float Value (Window)", "Glass", "Interior Panel Glass Scrap Amount")
        End If

        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(colLookupArgs))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        bMiscBool = winProps.CF_DoesAssemblyNameContainExteriorRow
        If bMiscBool Then
            sCurrentFloatValue = GetWindowQuestionCurrentFloatValue(colLookupArgs, "Glass", "Exterior Panel Glass Scrap Amount")
            rc = sCurrentFloatValue
            AddHistoryLogEntryVirtualFunctionRule(84881, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "Get Question Float Value (Window)", "Glass", "Exterior Panel Glass Scrap Amount")
        End If

        If winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing Then
            ' The condition name holds a pipe between the section and the question; it is passed
            ' to CustomCondition exactly as written.
            winProps.CF_isQuestVisibleGlassGlassPurchasing = CustomCondition("isQuestVisibleGlass|GlassPurchasing", New CustomBOMValueConditionParam(colLookupArgs))
            winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing = False
        End If
        bMiscBool = winProps.CF_isQuestVisibleGlassGlassPurchasing
        If bMiscBool Then
            sCurrentFloatValue = GetWindowQuestionCurrentFloatValue(colLookupArgs, "Glass", "Glass Scrap Amount")
            rc = sCurrentFloatValue
            AddHistoryLogEntryVirtualFunctionRule(84913, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "Get Question Float Value (Window)", "Glass", "Glass Scrap Amount")
        End If

        ' Empty when none of the three conditions held.
        Return rc
    End Function
    ''' <summary>
    ''' Always starts the result at "1", then replaces it with "2" when winProps.iPType equals 26,
    ''' so the result is "1" or "2" and never empty.
    ''' </summary>
    Private Function GetWindowPartValue_Case601(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oRule As BOMRule
        oGrilleApp = Nothing

        ' Get the wrapping and assembly information
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        ' Load some window info into a BomRule object
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Return value: The default is an empty string (i.e. do nothing).

        Dim bMiscBool As Boolean
        Dim winProps As WindowInfo_WNPV601 = New WindowInfo_WNPV601(oWin)

        bMiscBool = True

        ' ==================================
        ' V7.0
        ' Code change requested at meeting on 12/16/2015.
        ' Hard Coding the quantity value = 1.
        ' ==================================
        If bMiscBool Then

            ' bMiscBool was just set to True, so this branch always runs and serves as the
            ' default.
            rc = "1"
            AddHistoryLogEntryStandardValueRule(85144, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "1")
        End If

        ' ==================================
        ' V7.0
        ' Code change requested at meeting on 12/16/2015.
        ' ==================================
        bMiscBool = winProps.iPType = 26
        If bMiscBool Then
            rc = "2"
            AddHistoryLogEntryStandardValueRule(85145, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "2")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Returns the constant "1" for every window and logs that rule each time.
    ''' </summary>
    Private Function GetWindowPartValue_Case589(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oRule As BOMRule
        oGrilleApp = Nothing

        ' Get the wrapping and assembly information
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        ' Load some window info into a BomRule object
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Return value: The default is an empty string (i.e. do nothing).

        Dim bMiscBool As Boolean
        bMiscBool = True
        If bMiscBool Then
            '==== actions ====
            rc = "1"

            AddHistoryLogEntryStandardValueRule(83680, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "1")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Takes the window's "Frame Height" dimension and divides it by 6 when winProps.iSeriesID is
    ''' 18. For example, a height of "48" becomes SingleToString(8); any other series returns the
    ''' height unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case591(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oRule As BOMRule
        oGrilleApp = Nothing

        ' Get the wrapping and assembly information
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        ' Load some window info into a BomRule object
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Return value: The default is an empty string (i.e. do nothing).


        Dim fOp1, fOp2 As Single

        Dim sCurrentDimValue As String = ""
        fOp1 = 0.0
        fOp2 = 0.0

        Dim bMiscBool As Boolean
        Dim winProps As WindowInfo_WNPV591 = New WindowInfo_WNPV591(oWin)
        Dim colLookupArgs As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        bMiscBool = True

        If bMiscBool Then
            ' Always runs; the result is whatever GetWindowDimensionValue returns, possibly empty.
            sCurrentDimValue = GetWindowDimensionValue(colLookupArgs, "Frame Height")
            rc = sCurrentDimValue
            AddHistoryLogEntryVirtualFunctionRule(83691, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "Get Dimension Value (Window)", "Frame Height")
        End If

        bMiscBool = winProps.iSeriesID = 18
        If bMiscBool Then
            ' Divide By

            sCurrentDimValue = "6"

            ' The division needs both values to parse as Single. If rc does not parse but is not
            ' empty, it is left as it was. If the operand fails to parse, the operand text
            ' replaces rc.
            If FormatAsSingle(rc, fOp1) Then
                If FormatAsSingle(sCurrentDimValue, fOp2) Then
                    fOp1 /= fOp2
                    rc = SingleToString(fOp1)
                Else
                    rc = sCurrentDimValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty height has nothing to divide, so rc becomes the m_sError message,
                ' filled in with this rule's number and the action text.
                rc = String.Format(m_sError, "83693", "divide by")
            End If
            ' The history entry is written whenever the series condition holds, even when rc ended
            ' up unchanged or as an error message.
            AddHistoryLogEntryStandardValueRule(83693, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.D_by, BomHistoryTargets.Part, "6")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Starts at "1", then runs one of two helper chains chosen by the "Luma Screen Configuration"
    ''' answer, each of which may add 1 for certain assemblies. Finally it doubles the value for
    ''' assembly 171. Example: assembly 171 with base type 25, a configuration other than "Interior
    ''' Track" and "MSA VR-C6-4" goes "1" → 2 through the chain below, then 2 × 2 = 4.
    ''' </summary>
    Private Function GetWindowPartValue_Case592(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oRule As BOMRule
        oGrilleApp = Nothing

        ' Get the wrapping and assembly information
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        ' Load some window info into a BomRule object
        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Return value: The default is an empty string (i.e. do nothing).


        Dim fOp1, fOp2 As Single

        Dim sCurrentDimValue As String = ""
        fOp1 = 0.0
        fOp2 = 0.0

        Dim bMiscBool As Boolean
        Dim winProps As WindowInfo_WNPV592 = New WindowInfo_WNPV592(oWin)
        bMiscBool = True

        '==== actions ====
        If bMiscBool Then
            ' Base value that the later add and multiply rules build on.
            rc = "1"
            AddHistoryLogEntryStandardValueRule(83809, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.T_to, BomHistoryTargets.Part, "1")
        End If

        ' SetMainProperties must come before the CSRuleVariableValue call, so that the lookup runs
        ' against this rule's number.
        oRule.SetMainProperties(84188, 0, 0, 0, 0, 0)
        ' This test and the one below compare the same answer with "Interior Track" as = and <>,
        ' so for any single answer only one chain runs.
        bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_LumaScreenConfigurationAnswer, RuleSections.Window, "Screen", "Luma Screen Configuration")) <> "Interior Track")
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R84188(AssemblyID, PartID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(84189, 0, 0, 0, 0, 0)
        bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV2_Screen_LumaScreenConfigurationAnswer, RuleSections.Window, "Screen", "Luma Screen Configuration")) = "Interior Track")
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R84189(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Runs after both chains, so it doubles whatever they produced. The same parse, error and
        ' log handling as the division in case 591 applies here.
        bMiscBool = (AssemblyID = 171)
        If bMiscBool Then
            ' Multiply By

            sCurrentDimValue = "2"

            If FormatAsSingle(rc, fOp1) Then
                If FormatAsSingle(sCurrentDimValue, fOp2) Then
                    fOp1 *= fOp2
                    rc = SingleToString(fOp1)
                Else
                    rc = sCurrentDimValue
                End If
            ElseIf rc.Length = 0 Then
                ' Only reached when rc is empty; given the "1" set above, that happens only if a
                ' helper returned an empty string.
                rc = String.Format(m_sError, "83826", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(83826, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.M_by, BomHistoryTargets.Part, "2")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Checks base types 24, 25 and 26 in turn, each together with a Reinforced Meeting Sash answer
    ''' of either "MSA VR-C3-3" or "MSA VR-C6-4", and hands rc to the matching helper. iBasePType
    ''' can equal only one of these, so at most one helper runs per call.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R84188(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        oRule.SetMainProperties(83920, 0, 0, 0, 0, 0)
        Dim bMiscBool As Boolean
        ' AndAlso skips the question lookup when the base type differs, and the second test is
        ' tried only when the first failed. As a result the answer may be looked up twice.
        bMiscBool = ((winProps.iBasePType = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3"))
        If Not (bMiscBool) Then
            bMiscBool = ((winProps.iBasePType = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R83920(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Set again so that the checks for base type 25 are evaluated under their own rule number.
        oRule.SetMainProperties(83830, 0, 0, 0, 0, 0)
        bMiscBool = ((winProps.iBasePType = 25) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3"))
        If Not (bMiscBool) Then
            bMiscBool = ((winProps.iBasePType = 25) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R83830(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Same pattern for base type 26, leading to a helper that covers a wider set of
        ' assemblies.
        oRule.SetMainProperties(83839, 0, 0, 0, 0, 0)
        bMiscBool = ((winProps.iBasePType = 26) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3"))
        If Not (bMiscBool) Then
            bMiscBool = ((winProps.iBasePType = 26) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R83839(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Adds through up to two helpers: one for a left-side screen, one for a right-side screen.
    ''' Each side test accepts either the "Luma Panel Setup" answer or the "Screen Side" answer.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R83920(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        oRule.SetMainProperties(83922, 0, 0, 0, 0, 0)
        Dim bMiscBool As Boolean
        bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV5_Screen_LumaPanelSetupAnswer, RuleSections.Window, "Screen", "Luma Panel Setup")) = "Left")
        If Not (bMiscBool) Then
            bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.Window, "Screen", "Screen Side")) = "Left")
        End If
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R83922(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Independent of the left check, so if one answer says "Left" and the other "Right", both
        ' helpers run and each may add 1.
        oRule.SetMainProperties(83923, 0, 0, 0, 0, 0)
        bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.Window, "Screen", "Screen Side")) = "Right")
        If Not (bMiscBool) Then
            bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV5_Screen_LumaPanelSetupAnswer, RuleSections.Window, "Screen", "Luma Panel Setup")) = "Right")
        End If
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R83923(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Adds 1 to rc for assembly 169, or for assembly 170 when the sash answer is "MSA VR-C6-4".
    ''' For example, "1" becomes SingleToString(2). Other assemblies return rc as it came in.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R83922(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim sCurrentBoMValue As String = String.Empty
        Dim fOp1, fOp2 As Single
        fOp1 = 0.0
        fOp2 = 0.0
        ' Unlike the dispatching helpers, this call passes 592 as the fourth argument.
        oRule.SetMainProperties(83919, 0, 0, 592, 0, 0)
        Dim bMiscBool As Boolean
        bMiscBool = (AssemblyID = 169)
        If Not (bMiscBool) Then
            bMiscBool = ((AssemblyID = 170) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If bMiscBool Then
            ' Add To
            sCurrentBoMValue = "1"
            ' Adds only when rc parses. A non-numeric, non-empty rc is kept, and an empty rc
            ' becomes the m_sError message for rule 83919.
            If FormatAsSingle(rc, fOp1) Then
                If FormatAsSingle(sCurrentBoMValue, fOp2) Then
                    fOp1 += fOp2
                    rc = SingleToString(fOp1)
                Else
                    rc = sCurrentBoMValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83919", "add to")
            End If
            ' Logged whenever the assembly condition held, whichever branch set rc.
            AddHistoryLogEntryStandardValueRule(83919, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.A_to, BomHistoryTargets.Part, "1")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Mirror of the left-side rule with the assemblies swapped: adds 1 for assembly 170, or for
    ''' assembly 169 when the sash answer is "MSA VR-C6-4".
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R83923(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim sCurrentBoMValue As String = String.Empty
        Dim fOp1, fOp2 As Single
        fOp1 = 0.0
        fOp2 = 0.0
        oRule.SetMainProperties(83921, 0, 0, 592, 0, 0)
        Dim bMiscBool As Boolean
        bMiscBool = (AssemblyID = 170)
        If Not (bMiscBool) Then
            bMiscBool = ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If bMiscBool Then
            ' Add To
            sCurrentBoMValue = "1"
            ' Same parse and error handling as the left-side add, but the error text uses rule
            ' number 83921.
            If FormatAsSingle(rc, fOp1) Then
                If FormatAsSingle(sCurrentBoMValue, fOp2) Then
                    fOp1 += fOp2
                    rc = SingleToString(fOp1)
                Else
                    rc = sCurrentBoMValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83921", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(83921, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.A_to, BomHistoryTargets.Part, "1")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Base type 25 case: adds 1 for assemblies 169 and 170 with no further condition, and for
    ''' assembly 171 only when the sash answer is "MSA VR-C6-4". With the starting "1", assembly 171
    ''' reaches 2 here before the caller doubles it.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R83830(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim sCurrentBoMValue As String = String.Empty
        Dim fOp1, fOp2 As Single
        fOp1 = 0.0
        fOp2 = 0.0
        oRule.SetMainProperties(83838, 0, 0, 592, 0, 0)
        Dim bMiscBool As Boolean
        bMiscBool = (AssemblyID = 169)
        If Not (bMiscBool) Then
            bMiscBool = (AssemblyID = 170)
        End If
        If Not (bMiscBool) Then
            ' For 171 the answer is checked again here, even though the caller already matched
            ' either of the two answers.
            bMiscBool = ((AssemblyID = 171) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If bMiscBool Then
            ' Add To
            sCurrentBoMValue = "1"
            ' A non-numeric rc from an earlier rule passes through unchanged; only an empty rc
            ' turns into an error message.
            If FormatAsSingle(rc, fOp1) Then
                If FormatAsSingle(sCurrentBoMValue, fOp2) Then
                    fOp1 += fOp2
                    rc = SingleToString(fOp1)
                Else
                    rc = sCurrentBoMValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83838", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(83838, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.A_to, BomHistoryTargets.Part, "1")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Base type 26 case: adds 1 for assemblies 174 and 175 in every case, and for 169 or 170 only
    ''' with the "MSA VR-C6-4" answer. The four tests stop at the first one that holds.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R83839(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim sCurrentBoMValue As String = String.Empty
        Dim fOp1, fOp2 As Single
        fOp1 = 0.0
        fOp2 = 0.0
        oRule.SetMainProperties(83831, 0, 0, 592, 0, 0)
        Dim bMiscBool As Boolean
        bMiscBool = (AssemblyID = 174)
        If Not (bMiscBool) Then
            bMiscBool = (AssemblyID = 175)
        End If
        If Not (bMiscBool) Then
            ' Reached only when the assembly is neither 174 nor 175; AndAlso skips the lookup
            ' unless the assembly also matches.
            bMiscBool = ((AssemblyID = 169) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If Not (bMiscBool) Then
            bMiscBool = ((AssemblyID = 170) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C6-4"))
        End If
        If bMiscBool Then
            ' Add To
            sCurrentBoMValue = "1"
            ' Same add-to logic as the other add helpers; the error text carries rule number
            ' 83831.
            If FormatAsSingle(rc, fOp1) Then
                If FormatAsSingle(sCurrentBoMValue, fOp2) Then
                    fOp1 += fOp2
                    rc = SingleToString(fOp1)
                Else
                    rc = sCurrentBoMValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83831", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(83831, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.A_to, BomHistoryTargets.Part, "1")
        End If
        Return rc

    End Function
    ''' <summary>
    ''' Chain used for the "Interior Track" configuration. It checks base types 24, 25 and 26 like
    ''' the other chain, but only against the "MSA VR-C3-3" answer. A window with "MSA VR-C6-4"
    ''' passes through here unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R84189(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        oRule.SetMainProperties(84190, 0, 0, 0, 0, 0)
        Dim bMiscBool As Boolean
        bMiscBool = ((winProps.iBasePType = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3"))
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R84190(AssemblyID, PartID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(84195, 0, 0, 0, 0, 0)
        ' Each base type goes to its own helper; because iBasePType has one value, at most one of
        ' the three fires.
        bMiscBool = ((winProps.iBasePType = 25) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3"))
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R84195(AssemblyID, PartID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(84197, 0, 0, 0, 0, 0)
        bMiscBool = ((winProps.iBasePType = 26) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_ReinforcedMeetingSashAnswer", RuleVariableTypes.Question, winProps.QV4_Hardware_ReinforcedMeetingSashAnswer, RuleSections.Window, "Hardware", "Reinforced Meeting Sash")) = "MSA VR-C3-3"))
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R84197(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Left and right dispatch for base type 24 on this chain, with the same "either answer" tests
    ''' as the other chain's side split. Both helpers can run when the two answers disagree.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R84190(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        oRule.SetMainProperties(84191, 0, 0, 0, 0, 0)
        Dim bMiscBool As Boolean
        bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV5_Screen_LumaPanelSetupAnswer, RuleSections.Window, "Screen", "Luma Panel Setup")) = "Left")
        If Not (bMiscBool) Then
            bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.Window, "Screen", "Screen Side")) = "Left")
        End If
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R84191(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Evaluated even when the left branch already changed rc, so the right-side helper
        ' receives the updated value.
        oRule.SetMainProperties(84193, 0, 0, 0, 0, 0)
        bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV6_Screen_ScreenSideAnswer, RuleSections.Window, "Screen", "Screen Side")) = "Right")
        If Not (bMiscBool) Then
            bMiscBool = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV5_Screen_LumaPanelSetupAnswer, RuleSections.Window, "Screen", "Luma Panel Setup")) = "Right")
        End If
        If bMiscBool Then
            rc = GetWindowPartValue_Case592_R84193(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function
End Class
