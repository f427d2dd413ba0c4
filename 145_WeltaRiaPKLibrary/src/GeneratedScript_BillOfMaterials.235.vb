' Computes bill-of-materials instruction values for a window, with one entry function per case
' number. Each entry function takes the window's parent wrapping and grille app into a BOMRule,
' wraps the window in a case-specific info object and first sets the result to "0", logging that
' step. When the window's series ID is in the case's list, the function either adds a constant or
' passes the running string down a chain of rule functions, each taking the current value rc and
' returning it unchanged, replaced or increased. CustomCondition results are cached on the shared
' info object, so rule functions that share it evaluate each condition only once.
Option Explicit On

Imports System
Imports System.Reflection
Imports System.Math
Imports WeltaRia.DataAccessInterface
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case 1010 starts every window at "0" and adds 600 only for series 19 or 24. For series 19,
    ''' "0" parses to 0, 0 + 600 = 600, and SingleToString(600) is returned. Every other series gets
    ''' "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1010(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '(76302) [Window Instruction=(Operation=setstandardvalue, Formula=0)]
        '(76604) Window [Window Instruction=(Operation=Add, Multiplier=600)]

        Dim lValue As Single
        Dim rValue As Single
        Dim oRules As BOMRule
        Dim CurrWindow As AWindow
        Dim CurrWrapping As MIREVELWrapping
        Dim CurrGrilleApp As AGrilleApp

        Dim WindowInstructionValue As String = String.Empty

        ' SourceWindow is dereferenced at once for its wrapping and grille app, so a Nothing
        ' window fails here before any value is set.
        CurrWindow = SourceWindow
        CurrWrapping = Nothing
        CurrGrilleApp = Nothing
        CurrWrapping = CurrWindow.ParentWrapping
        CurrGrilleApp = CurrWindow.Grilleapp

        ' The rule object carries the window context that rule lookups need; here it is built the
        ' same way as in the other cases.
        oRules = New BOMRule
        oRules.Window = CurrWindow
        oRules.Wrapping = CurrWrapping
        oRules.GrilleApp = CurrGrilleApp

        Dim rs As String = String.Empty
        lValue = 0
        rValue = 0

        Dim wmFound As Boolean
        Dim oDataObject As New WindowInfo_WNAIV1010(CurrWindow)

        ' Forcing the flag True makes the standard-value step unconditional, so rule 76302 always
        ' seeds "0" and logs it before the series test runs. The later add then always has a
        ' numeric base.
        wmFound = True
        If wmFound Then
            Const sCodeValue As String = "0"
            rs = sCodeValue
            WindowInstructionValue = rs
            AddHistoryLogEntryStandardValueRule(76302, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, sCodeValue)

        End If

        ' The chained If Not tests act as a short-circuit Or: the series ID is compared until one
        ' comparison matches, and then wmFound stays True.
        wmFound = oDataObject.iSeriesID = 19
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 24
        If wmFound Then
            Dim cNumber As String = "600"
            ' Both strings are parsed as Single. Only when both parse is the sum written back. A
            ' current value that fails to parse and is not empty is left as it is. Only an empty
            ' one is replaced by the m_sError text, formatted with the rule number and "add to".
            If FormatAsSingle(WindowInstructionValue, lValue) Then
                If FormatAsSingle(cNumber, rValue) Then
                    lValue += rValue
                    WindowInstructionValue = SingleToString(lValue)
                Else
                    ' When the constant itself fails to parse, the result becomes the constant's
                    ' text and the earlier value is dropped.
                    WindowInstructionValue = cNumber
                End If
            ElseIf WindowInstructionValue.Length = 0 Then
                WindowInstructionValue = String.Format(m_sError, "76604", "add to")
            End If
            ' The add is logged for whichever branch ran, recording the resulting value and the
            ' constant "600" as the operand.
            AddHistoryLogEntryStandardValueRule(76604, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.FormulaString, cNumber)
        End If
        Return WindowInstructionValue
    End Function

    ''' <summary>
    ''' Case 1030 seeds "0". For the nine listed series, it hands the value to R76493, which picks a
    ''' trim value from the interior J-trim answer and the frame-width conditions. Every other
    ''' series keeps "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1030(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '(76491) [Window Instruction=(Operation=setstandardvalue, Formula=0)]

        Dim oRules As BOMRule
        Dim CurrWindow As AWindow
        Dim CurrWrapping As MIREVELWrapping
        Dim CurrGrilleApp As AGrilleApp

        Dim WindowInstructionValue As String = String.Empty

        CurrWindow = SourceWindow
        CurrWrapping = Nothing
        CurrGrilleApp = Nothing
        CurrWrapping = CurrWindow.ParentWrapping
        CurrGrilleApp = CurrWindow.Grilleapp

        oRules = New BOMRule
        oRules.Window = CurrWindow
        oRules.Wrapping = CurrWrapping
        oRules.GrilleApp = CurrGrilleApp


        Dim rs As String = String.Empty

        Dim wmFound As Boolean
        Dim oDataObject As New WindowInfo_WNAIV1030(CurrWindow)
        ' The attributes are built once from the window and assembly here and passed down, so
        ' every CustomCondition call in the sub-rules works on the same inputs.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        wmFound = True
        If wmFound Then
            Const sCodeValue As String = "0"
            rs = sCodeValue
            WindowInstructionValue = rs
            AddHistoryLogEntryStandardValueRule(76491, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, sCodeValue)

        End If

        ' Any one match in this list sends the window to the J-trim
        ' rules, and every other series keeps "0".
        wmFound = oDataObject.iSeriesID = 5
        ' The order of the series tests only changes which comparison ends the chain; the outcome
        ' is the same.
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 4
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 2
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 19
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 6
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 21
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 22
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 23
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 24
        If wmFound Then
            WindowInstructionValue = GetWindowInstructionValue_Case1030_R76493(AssemblyID, InstructionID, WindowInstructionValue, oRules, oDataObject, oAttributes)
        End If

        Return WindowInstructionValue
    End Function

    ''' <summary>
    ''' Tests the interior J-trim answer against "3 sides" and "4 Sides" in two independent checks,
    ''' sending a match to R76494 or R76500. If neither answer matches, rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1030_R76493(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1030, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '(76494) Frame [Window Instruction=(Operation=Query V2:Add)]
        ' [Conditions=(5,Interior PVC "J" Trim 3/4"[Is = "3 sides"])]
        '(76500) Frame [Window Instruction=(Operation=Query V2:Add)]
        ' [Conditions=(5,Interior PVC "J" Trim 3/4"[Is = "4 Sides"])]

        Dim f_WNAIV1030_76493_R1 As Boolean
        ' The rule number is set on oRule before each CSRuleVariableValue call, so each answer
        ' lookup runs under the rule it belongs to: 76494 for three sides and 76500 for four.
        oRule.SetMainProperties(76494, 0, 0, 0, 0, 0)
        f_WNAIV1030_76493_R1 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_InteriorPVCJTrim34Answer, RuleSections.InstructionsCol, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "3 sides")
        If f_WNAIV1030_76493_R1 Then
            rc = GetWindowInstructionValue_Case1030_R76494(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(76500, 0, 0, 0, 0, 0)
        ' The answer is looked up again instead of reusing the first result, because the rule
        ' context has just been changed to 76500.
        f_WNAIV1030_76493_R1 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_InteriorPVCJTrim34Answer, RuleSections.InstructionsCol, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "4 Sides")
        If f_WNAIV1030_76493_R1 Then
            rc = GetWindowInstructionValue_Case1030_R76500(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For three-sided J trim, walks width bands in order and sets rc to 120, 150, 180, 210 or 240
    ''' for each band whose condition holds. Each match overwrites rc and logs its own rule, so when
    ''' several conditions hold the last one wins. If only isCallFrameWidth(8-9) holds, rc becomes
    ''' "180", logged as 76496. If none hold, rc keeps the value passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1030_R76494(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1030, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '(76492) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76495) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76496) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76497) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76498) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]

        Dim cSelectedComboCodeValue As String = String.Empty
        Dim f_WNAIV1030_76494_R1 As Boolean
        ' The CFNotSet_ flag marks a condition that has not been evaluated yet. The first call
        ' stores the result in CF_ and clears the flag, so R76500, or a later call on the same
        ' info object, reuses the cached value.
        If winProps.CFNotSet_isCallFrameWidth07 Then
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        f_WNAIV1030_76494_R1 = winProps.CF_isCallFrameWidth07
        If f_WNAIV1030_76494_R1 Then
            cSelectedComboCodeValue = "120"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76492, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        f_WNAIV1030_76494_R1 = winProps.CF_isCallFrameWidth78
        If f_WNAIV1030_76494_R1 Then
            cSelectedComboCodeValue = "150"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76495, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        If winProps.CFNotSet_isCallFrameWidth89 Then
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        f_WNAIV1030_76494_R1 = winProps.CF_isCallFrameWidth89
        If f_WNAIV1030_76494_R1 Then
            cSelectedComboCodeValue = "180"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76496, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        ' The 210 band holds when base type is 25 with the (9-10) width condition, or base type is
        ' 26 with the (0-10) condition.
        f_WNAIV1030_76494_R1 = winProps.iBasePType = 25
        If f_WNAIV1030_76494_R1 Then
            ' The (9-10) condition is evaluated only for base type 25, so for other base types its
            ' cache flag can stay set.
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
            f_WNAIV1030_76494_R1 = winProps.CF_isCallFrameWidth910
        End If
        ' A false result falls through to the base type 26 test. For base type 25 with a false
        ' (9-10) condition, that test also fails, and the band does not apply.
        If Not f_WNAIV1030_76494_R1 Then
            f_WNAIV1030_76494_R1 = winProps.iBasePType = 26
            If f_WNAIV1030_76494_R1 Then
                If winProps.CFNotSet_isCallFrameWidth010 Then
                    winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallFrameWidth010 = False
                End If
                ' For base type 26, a true (0-10) result sets 210 after the 120, 150 and 180 bands
                ' have run, so it overrides any of them.
                f_WNAIV1030_76494_R1 = winProps.CF_isCallFrameWidth010
            End If
        End If
        If f_WNAIV1030_76494_R1 Then
            cSelectedComboCodeValue = "210"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76497, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        ' The (10-12) band is tested last, so when it holds its 240 replaces any earlier band's
        ' value.
        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        f_WNAIV1030_76494_R1 = winProps.CF_isCallFrameWidth1012
        If f_WNAIV1030_76494_R1 Then
            cSelectedComboCodeValue = "240"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76498, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For four-sided J trim, uses the same bands and base-type logic as R76494 but yields 150,
    ''' 188, 225, 263 or 300, logged under 76499 and 76501 to 76504. It shares the info object, so
    ''' conditions already evaluated by R76494 come from the cache.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1030_R76500(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1030, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        '(76499) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76501) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76502) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76503) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]
        '(76504) [(VCol:Combo to be Selected:INSTALLED;ColTo Read:CodeValue)]

        Dim cSelectedComboCodeValue As String = String.Empty
        Dim f_WNAIV1030_76500_R1 As Boolean
        ' If R76494 has already run on this info object, the flag is cleared and the cached result
        ' is read without calling CustomCondition again.
        If winProps.CFNotSet_isCallFrameWidth07 Then
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        f_WNAIV1030_76500_R1 = winProps.CF_isCallFrameWidth07
        If f_WNAIV1030_76500_R1 Then
            cSelectedComboCodeValue = "150"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76499, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        f_WNAIV1030_76500_R1 = winProps.CF_isCallFrameWidth78
        If f_WNAIV1030_76500_R1 Then
            cSelectedComboCodeValue = "188"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76501, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        If winProps.CFNotSet_isCallFrameWidth89 Then
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        f_WNAIV1030_76500_R1 = winProps.CF_isCallFrameWidth89
        If f_WNAIV1030_76500_R1 Then
            cSelectedComboCodeValue = "225"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76502, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        ' Same two-way test as the three-sided rule: base type 25 with (9-10), else base type 26
        ' with (0-10), giving 263.
        f_WNAIV1030_76500_R1 = winProps.iBasePType = 25
        If f_WNAIV1030_76500_R1 Then
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
            f_WNAIV1030_76500_R1 = winProps.CF_isCallFrameWidth910
        End If
        If Not f_WNAIV1030_76500_R1 Then
            f_WNAIV1030_76500_R1 = winProps.iBasePType = 26
            If f_WNAIV1030_76500_R1 Then
                If winProps.CFNotSet_isCallFrameWidth010 Then
                    winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallFrameWidth010 = False
                End If
                f_WNAIV1030_76500_R1 = winProps.CF_isCallFrameWidth010
            End If
        End If
        If f_WNAIV1030_76500_R1 Then
            cSelectedComboCodeValue = "263"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76503, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If
        ' As in the three-sided rule, a true (10-12) condition is applied last and its 300
        ' replaces any earlier band's value.
        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        f_WNAIV1030_76500_R1 = winProps.CF_isCallFrameWidth1012
        If f_WNAIV1030_76500_R1 Then
            cSelectedComboCodeValue = "300"
            rc = cSelectedComboCodeValue
            AddHistoryLogEntryStandardValueRule(76504, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, cSelectedComboCodeValue)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Case 1014 seeds "0" and, for the nine listed series, sends the value to R76739, which adds
    ''' amounts only for complete units. No attributes object is built, because this chain uses
    ''' answer lookups and field tests but not CustomCondition.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1014(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '(76739) Window [Window Instruction=(Operation=Add, Multiplier=579)]
        ' [Conditions=(4,Unit Type[Is = "Complete Unit"])]


        Dim oRules As BOMRule
        Dim CurrWindow As AWindow
        Dim CurrWrapping As MIREVELWrapping
        Dim CurrGrilleApp As AGrilleApp

        Dim WindowInstructionValue As String = String.Empty

        CurrWindow = SourceWindow
        CurrWrapping = Nothing
        CurrGrilleApp = Nothing
        CurrWrapping = CurrWindow.ParentWrapping
        CurrGrilleApp = CurrWindow.Grilleapp

        oRules = New BOMRule
        oRules.Window = CurrWindow
        oRules.Wrapping = CurrWrapping
        oRules.GrilleApp = CurrGrilleApp


        Dim rs As String = String.Empty

        Dim wmFound As Boolean
        Dim oDataObject As New WindowInfo_WNAIV1014(CurrWindow)

        wmFound = True
        If wmFound Then
            Const sCodeValue As String = "0"
            rs = sCodeValue
            WindowInstructionValue = rs
            AddHistoryLogEntryStandardValueRule(76303, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, sCodeValue)

        End If

        ' The same nine series as case 1030 pass this filter. Series 6 passes here but matches
        ' neither add list in R76320.
        wmFound = oDataObject.iSeriesID = 5
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 4
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 2
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 19
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 6
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 21
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 22
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 23
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 24
        If wmFound Then
            WindowInstructionValue = GetWindowInstructionValue_Case1014_R76739(AssemblyID, InstructionID, WindowInstructionValue, oRules, oDataObject)
        End If


        Return WindowInstructionValue
    End Function
    ''' <summary>
    ''' Continues to R76319 only when the Unit Type answer is exactly "Complete Unit". Any other
    ''' answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1014_R76739(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1014) As String

        Dim f_WNAIV1014_76739_R1 As Boolean
        ' The rule number 76319 is set on oRule before the Unit Type lookup, so the lookup runs
        ' under that rule.
        oRule.SetMainProperties(76319, 0, 0, 0, 0, 0)
        f_WNAIV1014_76739_R1 = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.InstructionsCol, "Unit Type", "Unit Type")) = "Complete Unit")
        If f_WNAIV1014_76739_R1 Then
            rc = GetWindowInstructionValue_Case1014_R76319(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Applies two independent adds in order: an assembled add through R76320, then a palletized
    ''' add through R76323. For series 5, base type 24, "Assembled" and "Palletized", the value goes
    ''' 0 + 579 = 579, then 579 + 386 = 965.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1014_R76319(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1014) As String

        Dim f_WNAIV1014_76739_R1 As Boolean
        oRule.SetMainProperties(76320, 0, 0, 0, 0, 0)
        ' AndAlso means the Assembly answer is looked up only when base type is 24. Other base
        ' types skip that lookup and the assembled add.
        f_WNAIV1014_76739_R1 = (winProps.iBasePType = 24 _
                    AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_AssemblyAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_UnitType_AssemblyAnswer, RuleSections.InstructionsCol, "Unit Type", "Assembly")) = "Assembled")
        If f_WNAIV1014_76739_R1 Then
            rc = GetWindowInstructionValue_Case1014_R76320(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        '(76322) [Window Instruction=(Operation=Add, Multiplier=386)]
        oRule.SetMainProperties(76323, 0, 0, 0, 0, 0)
        ' The shipping test does not depend on the assembled test, so a palletized unit gets 386
        ' even when no assembled amount was added.
        f_WNAIV1014_76739_R1 = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ShippingMethodAnswer", RuleVariableTypes.QuestionVariable, winProps.QV4_UnitType_ShippingMethodAnswer, RuleSections.InstructionsCol, "Unit Type", "Shipping Method")) = "Palletized")
        If f_WNAIV1014_76739_R1 Then
            rc = GetWindowInstructionValue_Case1014_R76323(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Adds 579 for series 5 or 21, or 705 for series 4, 2, 19, 22, 23 or 24. The two lists share
    ''' no series, so at most one amount is added. For series 19 starting at "0", the result is
    ''' "705", logged as 76321.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1014_R76320(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1014) As String

        Dim cNumber As String = String.Empty
        Dim lValue As Single = 0
        Dim rValue As Single = 0

        ' Or evaluates both comparisons, which is harmless here because each operand is a plain
        ' field comparison.
        If winProps.iSeriesID = 5 Or winProps.iSeriesID = 21 Then
            cNumber = "579"
            If FormatAsSingle(rc, lValue) Then
                If FormatAsSingle(cNumber, rValue) Then
                    lValue += rValue
                    rc = SingleToString(lValue)
                Else
                    rc = cNumber
                End If
            ElseIf rc.Length = 0 Then
                ' Only an empty, unparsable current value turns into the m_sError text; any other
                ' unparsable text passes through unchanged.
                rc = String.Format(m_sError, "76318", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76318, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.FormulaString, cNumber)
        End If

        ' A window whose series is in neither list, such as series 6, leaves this function with rc
        ' unchanged and no history entry.
        If winProps.iSeriesID = 4 _
            Or winProps.iSeriesID = 2 _
            Or winProps.iSeriesID = 19 _
            Or winProps.iSeriesID = 22 _
            Or winProps.iSeriesID = 23 _
            Or winProps.iSeriesID = 24 Then
            cNumber = "705"
            If FormatAsSingle(rc, lValue) Then
                If FormatAsSingle(cNumber, rValue) Then
                    lValue += rValue
                    rc = SingleToString(lValue)
                Else
                    rc = cNumber
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76321", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76321, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.FormulaString, cNumber)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Adds 386 with no further test, because the flag is forced True, and logs it as 76322.
    ''' Starting from 579, the result is "965"; starting from "0", it is "386".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1014_R76323(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1014) As String

        Dim cNumber As String = String.Empty
        Dim lValue As Single = 0
        Dim rValue As Single = 0

        Dim f_WNAIV1014_76739_R1 As Boolean
        f_WNAIV1014_76739_R1 = True
        If f_WNAIV1014_76739_R1 Then
            cNumber = "386"
            If FormatAsSingle(rc, lValue) Then
                If FormatAsSingle(cNumber, rValue) Then
                    lValue += rValue
                    rc = SingleToString(lValue)
                Else
                    rc = cNumber
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76322", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76322, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.FormulaString, cNumber)
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Case 1025 seeds "0" under rule 76304. For series 19 or 24 only, it passes the value, rule
    ''' object, info object and attributes to GetWindowInstructionValue_Case1025_R76470. Every other
    ''' series returns "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1025(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '(76304) [Window Instruction=(Operation=setstandardvalue, Formula=0)]
        Dim oRules As BOMRule
        Dim CurrWindow As AWindow
        Dim CurrWrapping As MIREVELWrapping
        Dim CurrGrilleApp As AGrilleApp

        Dim WindowInstructionValue As String = String.Empty

        CurrWindow = SourceWindow
        CurrWrapping = Nothing
        CurrGrilleApp = Nothing
        CurrWrapping = CurrWindow.ParentWrapping
        CurrGrilleApp = CurrWindow.Grilleapp

        oRules = New BOMRule
        oRules.Window = CurrWindow
        oRules.Wrapping = CurrWrapping
        oRules.GrilleApp = CurrGrilleApp

        Dim rs As String = String.Empty

        Dim wmFound As Boolean
        Dim oDataObject As New WindowInfo_WNAIV1025(CurrWindow)
        ' The attributes object is built here for the series 19 and 24 path and handed to the
        ' R76470 rule function together with the info object.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        wmFound = True
        If wmFound Then
            Const sCodeValue As String = "0"
            rs = sCodeValue
            WindowInstructionValue = rs
            AddHistoryLogEntryStandardValueRule(76304, WindowInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetStandardValue, BomHistoryTargets.FormulaString, sCodeValue)

        End If

        ' Only two series are tested here, so the delegate call runs for series 19 or 24 and is
        ' skipped for every other series.
        wmFound = oDataObject.iSeriesID = 19
        If Not wmFound Then wmFound = oDataObject.iSeriesID = 24
        If wmFound Then
            WindowInstructionValue = GetWindowInstructionValue_Case1025_R76470(AssemblyID, InstructionID, WindowInstructionValue, oRules, oDataObject, oAttributes)
        End If

        ' Returns either the seeded "0" or whatever the R76470 chain produced from it.
        Return WindowInstructionValue
    End Function

End Class
