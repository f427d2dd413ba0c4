' Works out the instruction value text for a window in a bill of materials, for instruction cases
' 863, 932 and 751. The case 932 and 751 entry functions build a BOMRule bound to the window, its
' parent wrapping and its grille app, and wrap the window in a per-case WindowInfo object. They
' then test rules in a fixed order. Each rule that matches overwrites or prepends to the running
' value rc and records a history entry through AddHistoryLogEntryStandardValueRule. Nested rules
' are split into chained private functions that take rc in and hand it back, so a child rule runs
' only when its parent's test passed. Every rule sets the shared BOMRule's main properties before
' its variables are read through CSRuleVariableValue.
Imports ZALDETIA.Foundation.Utilities
Imports ZALDETIA.DataServices
Imports rp = ZALDETIA.Services.ReportGeneration
Imports ZALDETIA.BusinessLayer

Public Partial Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instruction Value methods, Case 0 to Case 999"

#Region "WNAIV - Window Instruction Value"

    '''<summary>
    ''' --Instruction Value = DO NOT, for all assemblies other than the listed ones
    '''</summary>
    Private Function GetWindowInstructionValue_Case863_R70177(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        ' The text that gets applied is held in a; b records whether AssemblyID falls outside the
        ' listed set.
        Dim a As String = String.Empty
        Dim b As Boolean
        ' The AndAlso chain is True only when AssemblyID equals none of the listed IDs. For
        ' example, 193 is not listed, so b becomes True, while 135 makes b False.
        b = AssemblyID <> 135 _
         AndAlso AssemblyID <> 207 _
         AndAlso AssemblyID <> 178 _
         AndAlso AssemblyID <> 179 _
         AndAlso AssemblyID <> 180 _
         AndAlso AssemblyID <> 181 _
         AndAlso AssemblyID <> 182 _
         AndAlso AssemblyID <> 133 _
         AndAlso AssemblyID <> 177 _
         AndAlso AssemblyID <> 134 _
         AndAlso AssemblyID <> 133 _
         AndAlso AssemblyID <> 176 _
         AndAlso AssemblyID <> 185 _
         AndAlso AssemblyID <> 188 _
         AndAlso AssemblyID <> 189 _
         AndAlso AssemblyID <> 191 _
         AndAlso AssemblyID <> 190 _
         AndAlso AssemblyID <> 192 _
         AndAlso AssemblyID <> 183 _
         AndAlso AssemblyID <> 186 _
         AndAlso AssemblyID <> 184 _
         AndAlso AssemblyID <> 187 _
         AndAlso AssemblyID <> 187 _
         AndAlso AssemblyID <> 203 _
         AndAlso AssemblyID <> 205 _
         AndAlso AssemblyID <> 202 _
         AndAlso AssemblyID <> 206 _
         AndAlso AssemblyID <> 204 _
         AndAlso AssemblyID <> 207 _
         AndAlso AssemblyID <> 200 _
         AndAlso AssemblyID <> 208 _
         AndAlso AssemblyID <> 201 _
         AndAlso AssemblyID <> 209
        ' For an unlisted assembly, "DO NOT " with its trailing space is put in front of whatever
        ' rc already holds. For example, "ROUTE" becomes "DO NOT ROUTE", and an empty rc becomes
        ' just "DO NOT ".
        If b = True Then
            a = "DO NOT "
            rc = a & rc
            ' The history entry is logged as a Prepend and carries only the prepended text, not
            ' the full resulting value.
            AddHistoryLogEntryStandardValueRule(70175, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Prepend, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "DO NOT ")
        End If

        ' This runs whether or not the prepend happened. For example, assembly 195 is unlisted, so
        ' it first gets the "DO NOT " prefix, and it can then reach the child rule, which may
        ' replace the whole value.
        oRule.SetMainProperties(72127, 0, 0, 0, 0, 0)
        ' Any of the four door model answers passes. OrElse stops at the first match, so
        ' CSRuleVariableValue is called between one and four times, each time with a freshly built
        ' RuleVariable.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Rule, winProps.QV4_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Embossed" _
         OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Rule, winProps.QV4_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Flat" _
         OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Rule, winProps.QV4_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Cambered Top" _
         OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Rule, winProps.QV4_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Round Top" Then
            ' The child gets the current rc, possibly already prefixed, and returns it either
            ' unchanged or replaced.
            rc = GetWindowInstructionValue_Case863_R72127(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        ' If the door model matched none of the four answers, the value returned is the one from
        ' the prepend step.
        Return rc
    End Function

    '''<summary>
    ''' --Instruction Value = Produce
    '''</summary>
    Private Function GetWindowInstructionValue_Case863_R72127(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim a As String = String.Empty
        ' Unlike its parent rule, this rule passes the case number 863 as the third argument of
        ' SetMainProperties.
        oRule.SetMainProperties(72126, 0, 863, 0, 0, 0)
        ' In VB, AndAlso binds tighter than OrElse, so each line is one pair: a specific assembly
        ' ID together with a "Yes" on its own panel question. Assembly 196 with the center-left
        ' answer "Yes" matches. Assembly 196 with only the left panel answered "Yes" does not.
        ' Short-circuiting means only the question paired with the current assembly is evaluated.
        If AssemblyID = 193 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_RequiredPanels_LeftPanelExteriorRowAnswer", RuleVariableTypes.Rule, winProps.QV6_RequiredPanels_LeftPanelExteriorRowAnswer, RuleSections.None, "Required Panels", "Left Panel (Exterior Row)")) = "Yes" _
         OrElse AssemblyID = 196 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_RequiredPanels_CenterLeftPanelExteriorRowAnswer", RuleVariableTypes.Rule, winProps.QV7_RequiredPanels_CenterLeftPanelExteriorRowAnswer, RuleSections.None, "Required Panels", "Center Left Panel (Exterior Row)")) = "Yes" _
         OrElse AssemblyID = 197 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_RequiredPanels_CenterRightPanelExteriorRowAnswer", RuleVariableTypes.Rule, winProps.QV8_RequiredPanels_CenterRightPanelExteriorRowAnswer, RuleSections.None, "Required Panels", "Center Right Panel (Exterior Row)")) = "Yes" _
         OrElse AssemblyID = 194 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_RequiredPanels_RightPanelExteriorRowAnswer", RuleVariableTypes.Rule, winProps.QV9_RequiredPanels_RightPanelExteriorRowAnswer, RuleSections.None, "Required Panels", "Right Panel (Exterior Row)")) = "Yes" _
         OrElse AssemblyID = 195 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_RequiredPanels_CenterPanelExteriorRowAnswer", RuleVariableTypes.Rule, winProps.QV10_RequiredPanels_CenterPanelExteriorRowAnswer, RuleSections.None, "Required Panels", "Center Panel (Exterior Row)")) = "Yes" Then
            a = "PRODUCE"
            ' The value is replaced outright, so a "DO NOT " prefix added by the parent rule is
            ' discarded.
            rc = a
            AddHistoryLogEntryStandardValueRule(72126, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "PRODUCE")
        End If
        ' The value comes back unchanged when the assembly has no "Yes" on its paired panel
        ' question.
        Return rc
    End Function
#End Region

#Region "WNAIV - Window Instruction Value"

    '''<summary>
    ''' Instruction Value is ROUTE. IF Unit Type = Glass Only THEN DO NOT ROUTE these panels for the ASSEMBLIES 196 195 197 193 194
    ''' Item_Key: [932]
    '''</summary>
    '''<param name="SourceWindow">Window for which Instruction value has to be calculated</param>
    '''<param name="AssemblyID">Assembly to which window has to be added</param>
    '''<param name="InstructionID">Instruction ID for which Instruction Value has to be generated</param>
    Private Function GetWindowInstructionValue_Case932(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Stays empty only until the base rule below sets it.
        Dim rc As String = String.Empty
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleapp As WeltaRia.AGrilleApp = Nothing
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        ' SourceWindow must not be Nothing, because its members are read here without a check.
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        ' Inside this method, the local name rp hides the imported rp namespace alias.
        Dim rp As New NonCS_BillOfMaterials.BOMRule

        ' The rule is bound to the window and its related objects before any rule runs.
        rp.Window = oWindow
        rp.Wrapping = oWrapping
        rp.GrilleApp = oGrilleapp
        Dim a As String = String.Empty
        Dim b As Boolean
        ' A single window info object is built and passed down the whole rule chain.
        Dim winProps As New WindowInfo_WNAIV932(oWindow)

        ' b is forced True, so every window starts from "ROUTE", logged under rule 72324, before
        ' the override chain runs.
        b = True
        If b = True Then
            a = "ROUTE"
            rc = a
            AddHistoryLogEntryStandardValueRule(72324, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "ROUTE")
        End If

        ' The shared BOMRule is pointed at rule 72326 before the unit type is read.
        rp.SetMainProperties(72326, 0, 0, 0, 0, 0)
        ' Any unit type other than "Complete Unit" enters the chain, an empty answer included. The
        ' next level narrows this to "Glass Only". For example, "Glass Only" on assembly 195 gives
        ' "DO NOT ROUTE", while "Glass Only" on assembly 200 stays "ROUTE".
        If CSRuleVariableValue(rp, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Rule, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.None, "Unit Type", "Unit Type")) <> "Complete Unit" Then
            rc = GetWindowInstructionValue_Case932_R72326(AssemblyID, InstructionID, rc, rp, winProps)
        End If
        Return rc

    End Function

    ''' <summary>
    ''' This is the middle level of the case 932 chain. It reuses the caller's BOMRule and window
    ''' info and passes rc through.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case932_R72326(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV932) As String
        ' This overwrites the main properties that the caller set on the same BOMRule object.
        oRule.SetMainProperties(72329, 0, 0, 0, 0, 0)
        ' Only an exact "Glass Only" answer continues down the chain. Any other non-complete
        ' answer leaves rc as "ROUTE".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Rule, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.None, "Unit Type", "Unit Type")) = "Glass Only" Then
            rc = GetWindowInstructionValue_Case932_R72329(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        Return rc
    End Function

    '''<summary>
    ''' --Instruction Value = do not route these garden panels
    '''</summary>
    Private Function GetWindowInstructionValue_Case932_R72329(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV932) As String
        ' Here a is a Boolean, unlike the String a in the other functions.
        Dim a As Boolean
        ' True for exactly five assembly IDs: 193, 194, 195, 196 and 197.
        a = AssemblyID = 196 _
         OrElse AssemblyID = 195 _
         OrElse AssemblyID = 197 _
         OrElse AssemblyID = 193 _
         OrElse AssemblyID = 194
        If a = True Then
            ' No SetMainProperties call is made at this level, so the rule keeps the properties
            ' set for 72329 when the next function logs.
            rc = GetWindowInstructionValue_Case932_R72327(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        Return rc
    End Function

    '''<summary>
    ''' --Instruction Value = DO NOT ROUTE
    '''</summary>
    Private Function GetWindowInstructionValue_Case932_R72327(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV932) As String
        Dim a As String = String.Empty
        ' b is constant True, so reaching this function always sets the value.
        Dim b As Boolean = True
        If b = True Then
            a = "DO NOT ROUTE"
            ' This overwrites the "ROUTE" base value that the entry function set.
            rc = a
            AddHistoryLogEntryStandardValueRule(72325, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "DO NOT ROUTE")
        End If
        ' The return value always equals "DO NOT ROUTE".
        Return rc
    End Function

#End Region

#Region "WNAIV - Window Instruction Value"

    '''<summary>
    ''' Color code of the aluminum row extrusions: W for white, C for cream white, B for commercial brown, K for black.
    ''' Item_Key: [751]
    '''</summary>
    '''<param name="SourceWindow">Window for which Instruction value has to be calculated</param>
    '''<param name="AssemblyID">Assembly to which window has to be added</param>
    '''<param name="InstructionID">Instruction ID for which Instruction Value has to be generated</param>
    Private Function GetWindowInstructionValue_Case751(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Stays empty when none of the four colour rules below matches.
        Dim rc As String = String.Empty
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleapp As WeltaRia.AGrilleApp = Nothing
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        Dim rp As New NonCS_BillOfMaterials.BOMRule

        rp.Window = oWindow
        rp.Wrapping = oWrapping
        rp.GrilleApp = oGrilleapp
        Dim a As String = String.Empty
        Dim b As Boolean
        Dim winProps As New WindowInfo_WNAIV751(oWindow)
        ' colInfo is built once from the window and assembly ID and shared by every custom
        ' condition in this method.
        Dim colInfo As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Four rules run in order and each one assigns rc, so the last rule that matches decides
        ' the result. For example, a Base Color of "White #141" gives "W". If the exterior colour
        ' is also "Black (K-90421)" and the exterior-row condition holds, "K" then overwrites it.
        rp.SetMainProperties(66854, 0, 751, 0, 0, 0)
        ' The W rule is an OR of several alternatives. Most of them pair a colour answer with an
        ' assembly-name condition, both of which must hold.
        b = CSRuleVariableValue(rp, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #141"
        If b Then
            ' The exterior-row custom condition is computed lazily. The CFNotSet flag makes
            ' CustomCondition run at most once per call of this method, and only after some colour
            ' test has matched. Every later rule reuses the stored result.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            b = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' Each If Not b block tries the next alternative only when none of the earlier ones
        ' matched, so b ends up as the OR of all of them.
        If Not b Then
            ' The exterior answer "White #137 (Cream)" leads to "W" here, not to "C". The C rule
            ' only reads the overall Base Color answer.
            b = CSRuleVariableValue(rp, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not b Then
            b = CSRuleVariableValue(rp, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not b Then
            ' Interior colour answers are paired with the interior-row condition, which has its
            ' own lazy cache flag.
            b = CSRuleVariableValue(rp, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White #141"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not b Then
            ' This alternative is the only one with no assembly-name condition: a Base Color of
            ' "White #141" alone is enough for "W".
            b = CSRuleVariableValue(rp, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Rule, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141"
        End If
        If Not b Then
            b = CSRuleVariableValue(rp, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' W is set only if at least one alternative held. Otherwise rc keeps its empty starting
        ' value.
        If b Then
            a = "W"
            rc = a
            AddHistoryLogEntryStandardValueRule(66854, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "W")
        End If

        ' The C rule is a single test on the overall Base Color answer, and it overwrites "W" when
        ' it matches.
        rp.SetMainProperties(66856, 0, 751, 0, 0, 0)
        b = CSRuleVariableValue(rp, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Rule, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137"
        If b Then
            a = "C"
            rc = a
            AddHistoryLogEntryStandardValueRule(66856, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "C")
        End If

        ' The B rule accepts two brown codes on either the exterior or the interior answer. Each
        ' one is paired with the matching row condition, and any earlier W or C is overwritten.
        rp.SetMainProperties(66855, 0, 751, 0, 0, 0)
        b = CSRuleVariableValue(rp, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)"
        If b Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            b = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not b Then
            b = CSRuleVariableValue(rp, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not b Then
            b = CSRuleVariableValue(rp, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (A19)"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not b Then
            b = CSRuleVariableValue(rp, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If b Then
            a = "B"
            rc = a
            AddHistoryLogEntryStandardValueRule(66855, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "B")
        End If

        ' The K rule is checked last, so a match here takes precedence over W, C and B.
        rp.SetMainProperties(82844, 0, 751, 0, 0, 0)
        b = CSRuleVariableValue(rp, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)"
        If b Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            b = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not b Then
            b = CSRuleVariableValue(rp, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Rule, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)"
            If b Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(colInfo))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                b = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If b Then
            a = "K"
            rc = a
            AddHistoryLogEntryStandardValueRule(82844, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.InstructionValue, "K")
        End If

        ' Returns the last colour code that matched, or an empty string when no rule applied.
        Return rc

    End Function

#End Region

#End Region

End Class
