' Resolves bill-of-materials instruction values for a window, each in its own private function
' that takes the source window, an assembly id and an instruction id and returns the value as a
' string. Most of these functions read the current answer to one named question on the window and
' record a history entry naming that question. Two of them read text answers and the rest read
' numeric answers under the Discounting group. The 1050 case instead tests the window's Unit Type
' / Demo Door answer and, only when it is one of two accepted values, passes control to its
' companion function, which builds a label from the window's series id and that same answer. Each
' function creates its own rule and lookup objects, so the functions pass nothing to one another
' except through the companion call.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Windows.Forms
Imports System.Convert
Imports WeltaRia.BaseObjects

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns the window's current text answer to the Door Panel / Decorative Shelf question, as
    ''' given by GetWindowQuestionCurrentStringValue, and logs it under history id 57663 with the
    ''' GetValue action.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case677(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        ' rc starts empty, so the function returns an empty string if nothing assigns it.
        Dim rc As String = String.Empty
        'GETQUESTIONSTRINGVALOBJWNDR*Door Panel*Decorative Shelf~
        Dim oWindow As AWindow = SourceWindow
        ' oWindow's properties are read immediately below with no check, so a Nothing SourceWindow
        ' raises a NullReferenceException here, before any lookup or history entry happens.
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        ' The lookup attributes bundle the window with the assembly id. Besides the literal group
        ' and question names, they are the only input the question helper receives.
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            ' bOP1 is set to True just above the If, so this block runs on every call and rc
            ' always takes the helper's result.
            sReturn = GetWindowQuestionCurrentStringValue(oBOMLookupRoutineAttributes, _
                            "Door Panel", "Decorative Shelf")
            rc = sReturn
            ' The history entry records the value just returned with the GetValue action. The
            ' trailing strings repeat the routine label, group and question, and every history
            ' entry in this file passes -1 for both arguments that follow InstructionID.
            AddHistoryLogEntryVirtualFunctionRule(57663, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question String Value (Window)", "Door Panel", "Decorative Shelf")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the demo-door label for the window. The result is empty unless the Unit Type / Demo
    ''' Door answer is Yes or Yes no Stickers; for either of those, the label is built by
    ''' GetWindowInstructionValue_Case1050_R80238.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1050(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'SETVARWNDOW*QV2_UnitType_DemoDoorAnswer*Unit Type*Demo Door =~ {Yes}~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim bIF1 As Boolean
        ' winProps wraps the window and exposes both the Demo Door answer and the series id. It is
        ' passed on to the companion function, so both functions read the same object.
        Dim winProps As New WindowInfo_WNAIV1050(oWindow)
        ' The 80238 set here remains on the rule while the answer is tested below and through the
        ' two series-id blocks of the companion function. The companion function changes it only
        ' before each of its sticker checks.
        oRule.SetMainProperties(80238, 0, 0, 0, 0, 0)

        '2. Evaluate all clauses or statements 
        'OR -> IF-Then
        bIF1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DemoDoorAnswer", _
                RuleVariableTypes.Text, winProps.QV2_UnitType_DemoDoorAnswer, RuleSections.Other, _
                "Unit Type", "Demo Door")) = "Yes"
        ' These two comparisons form an OR: the second test runs only when the answer was not Yes.
        ' bIF1 therefore ends True for exactly the two accepted answers and False for anything
        ' else, including an empty answer.
        If (bIF1 = False) Then
            bIF1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DemoDoorAnswer", _
                    RuleVariableTypes.Text, winProps.QV2_UnitType_DemoDoorAnswer, RuleSections.Other, _
                    "Unit Type", "Demo Door")) = "Yes no Stickers"
        End If
        ' For any other answer the companion function is skipped and the empty rc is returned as
        ' it is.
        If bIF1 = True Then
            ' rc is still empty here. The companion function returns the whole label, which
            ' replaces it.
            rc = GetWindowInstructionValue_Case1050_R80238(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds the label from two independent parts: a type word chosen by series id, then a sticker
    ''' phrase chosen by the Demo Door answer. For example, series 13 with the answer Yes gives
    ''' HINGED WITH STICKERS, and series 1 with Yes no Stickers gives SLIDER NO STICKERS. A series
    ''' id outside both lists adds no type word, so the label is the sticker phrase alone.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1050_R80238(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1050) As String
        'APPENDTOWIDLABELRULE*80236~
        Dim sReturn As String = String.Empty

        ' The chained Ifs test series ids 1, 2, 19, 18, 5, 6 and 4 in turn and stop testing at the
        ' first match, giving an OR over that list.
        Dim bIF1 As Boolean = winProps.iSeriesID = 1
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 2
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 19
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 18
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 5
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 6
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 4
        If bIF1 = True Then
            ' The trailing space separates the type word from the sticker phrase, because the
            ' later appends add no separator of their own.
            sReturn = "SLIDER "
            ' This assignment replaces rc rather than appending to it. Since the caller passes an
            ' empty string, the only effect is to set the first word.
            rc = sReturn
            ' Logged under 80236 with the GetValue action because the value is set here rather
            ' than extended.
            AddHistoryLogEntryStandardValueRule(80236, rc, _
                AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, _
                BomHistoryTargets.Value, "SLIDER ")
        End If

        'APPENDTOWIDLABELRULE*80237~
        bIF1 = winProps.iSeriesID = 13
        ' bIF1 was reassigned on the previous line, so this chain does not depend on the slider
        ' result. Its list of 13, 14, 16 and 20 shares no id with the slider list, so at most one
        ' type word is ever set.
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 14
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 16
        If Not bIF1 Then bIF1 = winProps.iSeriesID = 20
        If bIF1 = True Then
            sReturn = "HINGED "
            ' This also replaces rc, but because the two lists are disjoint it never overwrites
            ' SLIDER.
            rc = sReturn
            AddHistoryLogEntryStandardValueRule(80237, rc, _
                AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, _
                BomHistoryTargets.Value, "HINGED ")
        End If


        'SETMAINRULE*80279*0*1050*0*0*0~(17.1)
        oRule.SetMainProperties(80279, 0, 1050, 0, 0, 0)
        'SETVARWNDOW*QV2_UnitType_DemoDoorAnswer*Unit Type*Demo Door =~ {Yes no Stickers}~
        bIF1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DemoDoorAnswer", _
                RuleVariableTypes.Text, winProps.QV2_UnitType_DemoDoorAnswer, RuleSections.Other, _
                "Unit Type", "Demo Door")) = "Yes no Stickers"
        ' The answer is read again after the rule is switched to 80279, the same id passed to the
        ' history entry in this block.
        If bIF1 = True Then
            'APPENDTOWIDLABELRULE*NO STICKERS~
            sReturn = "NO STICKERS"
            ' Concatenation keeps any type word already in rc. With a series that matched neither
            ' list, rc is empty and the label becomes NO STICKERS alone.
            rc = rc & sReturn
            ' The Append action records that the value was extended. The entry logs the whole
            ' label so far, not just the appended phrase.
            AddHistoryLogEntryStandardValueRule(80279, rc, _
                AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, _
                BomHistoryTargets.Value, "NO STICKERS")
        End If

        'SETMAINRULE*80280*0*1050*0*0*0~(17.1)
        oRule.SetMainProperties(80280, 0, 1050, 0, 0, 0)
        'SETVARWNDOW*QV2_UnitType_DemoDoorAnswer*Unit Type*Demo Door =~ {Yes}~
        bIF1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DemoDoorAnswer", _
                RuleVariableTypes.Text, winProps.QV2_UnitType_DemoDoorAnswer, RuleSections.Other, _
                "Unit Type", "Demo Door")) = "Yes"
        ' The rule is switched to 80280 before this read. If the answer reads the same as it did
        ' in the caller, exactly one of the two sticker blocks runs, because the caller only comes
        ' here for Yes or Yes no Stickers.
        If bIF1 = True Then
            'APPENDTOWIDLABELRULE*WITH STICKERS~
            sReturn = "WITH STICKERS"
            ' As with NO STICKERS, no space is added here. A label with no type word therefore
            ' starts directly with WITH STICKERS.
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(80280, rc, _
                AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, _
                BomHistoryTargets.Value, "WITH STICKERS")
        End If

        ' The returned rc holds the type word, if any, followed by the sticker phrase, if any.
        Return rc
    End Function

    ''' <summary>
    ''' Returns the window's current numeric answer to Discounting / Booking ($) and logs it under
    ''' 84488.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1088(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Booking ($)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            ' The float helper's result is stored in a String. Option Strict Off allows the
            ' implicit conversion if the helper returns a number, and such a conversion formats
            ' the number using the current culture.
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Booking ($)")
            rc = sReturn
            ' The routine label passed here is the float variant, matching the helper called
            ' above, so the history entry shows how the value was obtained.
            AddHistoryLogEntryVirtualFunctionRule(84488, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Booking ($)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Flyer ($) by the same steps as the
    ''' Booking ($) case, logged under its own id, 84489.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1089(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Flyer ($)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Flyer ($)")
            rc = sReturn
            ' Each Discounting lookup passes a different history id, so entries for different
            ' questions carry different ids even though they share the group name.
            AddHistoryLogEntryVirtualFunctionRule(84489, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Flyer ($)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / LowE ($), logged under 84490.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1091(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*LowE ($)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "LowE ($)")
            rc = sReturn
            ' The value logged is exactly the string returned to the caller, because rc is not
            ' changed after this point.
            AddHistoryLogEntryVirtualFunctionRule(84490, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "LowE ($)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Other ($), logged under 84491.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1086(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Other ($)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Other ($)")
            rc = sReturn
            ' The literal question name appears twice, once in the lookup and once in the log, so
            ' both must be changed together when the question is renamed.
            AddHistoryLogEntryVirtualFunctionRule(84491, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Other ($)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Projects ($), logged under 84492.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1090(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Projects ($)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Projects ($)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84492, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Projects ($)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Promotional Discount ($), logged under
    ''' 84493.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1092(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Promotional Discount ($)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Promotional Discount ($)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84493, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Promotional Discount ($)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Showroom ($), logged under 84494.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1093(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Showroom ($)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Showroom ($)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84494, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Showroom ($)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / General discount (%), logged under
    ''' 84556, an id outside the sequence the neighbouring Discounting cases use.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1101(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*General discount (%)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "General discount (%)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84556, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "General discount (%)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Reads the Discounting / Other discount Name question with the string helper rather than the
    ''' float one, so the answer comes back as the text the helper returns, with no numeric
    ''' conversion. It is logged under 84502.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1100(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONSTRINGVALOBJWNDR*Discounting*Other discount Name~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentStringValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Other discount Name")
            rc = sReturn
            ' The routine label here is the string variant, unlike the neighbouring Discounting
            ' entries, matching the helper used above.
            AddHistoryLogEntryVirtualFunctionRule(84502, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question String Value (Window)", "Discounting", "Other discount Name")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Pickup Discount (%), logged under 84560.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1105(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Pickup Discount (%)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Pickup Discount (%)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84560, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Pickup Discount (%)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Booking (%), logged under 84495. It is
    ''' the percentage counterpart of the Booking ($) case and reads a separate question.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1095(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Booking (%)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Booking (%)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84495, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Booking (%)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Flyer (%), logged under 84496. It reads
    ''' a different question from the Flyer ($) case.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1094(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Flyer (%)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Flyer (%)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84496, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Flyer (%)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / LowE (%), logged under 84497.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1099(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*LowE (%)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "LowE (%)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84497, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "LowE (%)")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns the current numeric answer to Discounting / Other (%), logged under 84498.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1087(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        'GETQUESTIONFLOATVALOBJWNDR*Discounting*Other (%)~
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturn As String = String.Empty
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Option #1
        Dim bOP1 As Boolean = True
        '2. Evaluate all clauses or statements 
        If bOP1 = True Then
            ' As in every lookup case in this file, bOP1 is True, so this lookup and its history
            ' entry run on every call.
            sReturn = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, _
                            "Discounting", "Other (%)")
            rc = sReturn
            AddHistoryLogEntryVirtualFunctionRule(84498, rc, AssemblyID, _
                InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.Value, _
                "Get Question Float Value (Window)", "Discounting", "Other (%)")
        End If
        ' rc holds the helper's result in its string form, the same value just written to the
        ' history log.
        Return rc
    End Function

End Class
