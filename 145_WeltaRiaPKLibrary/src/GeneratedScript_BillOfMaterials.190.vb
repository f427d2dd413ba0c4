Option Strict Off
Option Explicit On

Imports WeltaRia.VSABaseInterfaces
Imports WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Works out the shipping or assembly instruction for template 929. The rules run in order,
    ''' and each match overwrites rcString, so the last matching rule wins.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case929(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Initialize the Return Value
        Dim rcString As String = String.Empty
        'Create Variables to Hold Objects
        Dim ourWindow As AWindow = SourceWindow
        Dim ourItem As MIREVELWrapping = Nothing
        Dim ourGrilleApp As AGrilleApp = Nothing
        'Set Object To Default To Wrapping of Item in Case it is Nothing
        ourItem = ourWindow.ParentWrapping
        ourGrilleApp = ourWindow.Grilleapp
        Dim ourObject As BOMRule = New BOMRule
        ourObject.Window = ourWindow
        ourObject.Wrapping = ourItem
        ourObject.GrilleApp = ourGrilleApp
        Dim strValue As String = String.Empty
        Dim bMatch As Boolean
        Dim WinInfo As New WindowInfo_WNAIV929(ourWindow)

        ' Case 1-Rough Openings Shipping
        ourObject.SetMainProperties(72316, 0, 0, 0, 0, 0)

        ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Panel Only
        bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Panel Only")

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Glass Only
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Glass Only")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Screen Only
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Screen Only")

        End If

        ' All thirteen comparisons read the same Unit Type answer against distinct values.
        If bMatch = True Then
            rcString = GetWindowInstructionValue_Case929_R72316(AssemblyID, InstructionID, rcString, ourObject, WinInfo)
        End If

        ' Case 2-Shipping Bulk
        ourObject.SetMainProperties(72374, 0, 929, 0, 0, 0)

        ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Brickmould
        bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Brickmould")

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Frame Only
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Frame Only")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Interior Capping
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Interior Capping")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Exterior Capping
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Exterior Capping")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Head
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Head")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Sill
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Sill")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Right Jamb
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Right Jamb")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Left Jamb
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Left Jamb")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Jambs
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Jambs")
        End If

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Frame Extensions
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, WinInfo.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Frame Extensions")
        End If

        If bMatch = False Then
            ' Compare: Product Type (Product Type) EqualTo(Is equal to) Architectural Fixed Frame
            bMatch = (WinInfo.iPType = WeltaRia.ProductTypes.ptArhcitecturalFXF)
        End If

        ' This rule runs after the 72316 branch and overwrites its result. None of the unit
        ' types here are Panel, Glass or Screen Only, so only the product-type test can cause
        ' an overwrite. An Architectural Fixed Frame that is also Panel, Glass or Screen Only
        ' ends up with "SHIPPING".
        If bMatch = True Then
            strValue = "SHIPPING"
            rcString = strValue
            AddHistoryLogEntryStandardValueRule(72374, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            "SHIPPING")
        End If

        ' The result is empty when neither unit-type group nor the product type matches. It is
        ' also empty when the 72316 branch matched but the assembly ID is in none of its
        ' lists.
        Return rcString

    End Function

    ''' <summary>
    ''' Sends the rough-openings shipping rules by unit type. Panel Only goes to R72319, and
    ''' Glass Only and Screen Only go to R72317. If neither matches, rc comes back unchanged.
    ''' This changes the main properties of the caller's oRule, and the caller sets them again
    ''' before its next rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case929_R72316(ByVal AssemblyID As Integer, ByVal InstructionID As Integer,
     ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV929) As String

        Dim bMatch As Boolean

        ' Case 1-Rough Openings Shipping
        oRule.SetMainProperties(72319, 0, 0, 0, 0, 0)

        ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Panel Only
        bMatch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Panel Only")

        ' Panel Only and Glass/Screen Only compare the same answer against different values,
        ' so for a given unit type only one of the two helpers is called.
        If bMatch = True Then
            rc = GetWindowInstructionValue_Case929_R72319(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        ' Case 2-Rough Openings Shipping
        oRule.SetMainProperties(72317, 0, 0, 0, 0, 0)

        ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Glass Only
        bMatch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Glass Only")

        If bMatch = False Then
            ' Compare: Unit Type (Unit Type) EqualTo(Is equal to) Screen Only
            bMatch = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.rsCurrentAnswer, "Unit Type", "Unit Type")) = "Screen Only")

        End If

        If bMatch = True Then
            rc = GetWindowInstructionValue_Case929_R72317(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' For Panel Only units, maps the assembly ID to "MANUAL ASSEMBLY" or "KD WRAPPING". The
    ''' two ID lists share no value, so at most one assignment happens. Any other ID returns rc
    ''' as passed in. The history entries carry rule IDs 72318 and 72320, not the 72319 set on
    ''' oRule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case929_R72319(ByVal AssemblyID As Integer, ByVal InstructionID As Integer,
     ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV929) As String

        Dim strValue As String = String.Empty
        Dim bMatch As Boolean

        bMatch = (AssemblyID = 135)
        If bMatch = False Then
            bMatch = (AssemblyID = 178)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 179)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 180)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 181)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 182)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 133)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 177)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 134)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 176)
        End If

        If bMatch = True Then
            strValue = "MANUAL ASSEMBLY"
            rc = strValue
            AddHistoryLogEntryStandardValueRule(72318, rc, AssemblyID, InstructionID,
                -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
                "MANUAL ASSEMBLY")
        End If

        ' These are the same ten IDs as the "SHIPPING" list in R72317. For Panel Only they
        ' give "KD WRAPPING" instead.
        bMatch = AssemblyID = 132
        If bMatch = False Then
            bMatch = (AssemblyID = 171)
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 172
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 174
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 173
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 175
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 130
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 169
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 131
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 170
        End If

        If bMatch = True Then
            strValue = "KD WRAPPING"
            rc = strValue
            AddHistoryLogEntryStandardValueRule(72320, rc, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            "KD WRAPPING")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For Glass Only and Screen Only units, the ten KD-wrapping IDs plus 24 and 39 give
    ''' "SHIPPING". The manual-assembly IDs match the list in R72319 value for value. The two
    ''' lists share no ID, so their order does not change the result, and any other ID returns
    ''' rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case929_R72317(ByVal AssemblyID As Integer, ByVal InstructionID As Integer,
      ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV929) As String

        Dim strValue As String = String.Empty
        Dim bMatch As Boolean
        ' Case 2-Rough Openings Shipping
        bMatch = (AssemblyID = 132)
        If bMatch = False Then
            bMatch = (AssemblyID = 171)
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 172
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 174
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 173
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 175
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 130
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 169
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 131
        End If
        If bMatch = False Then
            bMatch = AssemblyID = 170
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 24)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 39)
        End If
        If bMatch = True Then
            strValue = "SHIPPING"
            rc = strValue
            AddHistoryLogEntryStandardValueRule(72330, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction, "SHIPPING")
        End If


        ' This is the same ten-ID list as the manual-assembly check in R72319, logged under
        ' rule 72312 instead of 72318.
        bMatch = (AssemblyID = 135)
        If bMatch = False Then
            bMatch = (AssemblyID = 178)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 179)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 180)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 181)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 182)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 133)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 177)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 134)
        End If
        If bMatch = False Then
            bMatch = (AssemblyID = 176)
        End If

        If bMatch = True Then
            strValue = "MANUAL ASSEMBLY"
            rc = strValue
            AddHistoryLogEntryStandardValueRule(72312, rc, AssemblyID, InstructionID,
                  -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
                  "MANUAL ASSEMBLY")
        End If


        Return rc

    End Function

    ''' <summary>
    ''' Grille bar spacing for template 470. Only grille bar position 5 produces text. Any other
    ''' position returns an empty string and writes nothing to the log.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case470(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Initialize the Return Value
        Dim rcString As String = String.Empty
        'Create Variables to Hold Objects
        Dim ourWindow As AWindow = SourceWindow
        Dim ourItem As MIREVELWrapping = Nothing
        Dim ourGrilleApp As AGrilleApp = Nothing
        'Set Object To Default To Wrapping of Item in Case it is Nothing
        ourItem = ourWindow.ParentWrapping
        ourGrilleApp = ourWindow.Grilleapp
        Dim ourObject As BOMRule = New BOMRule
        ourObject.Window = ourWindow
        ourObject.Wrapping = ourItem
        ourObject.GrilleApp = ourGrilleApp
        Dim strValue As String = String.Empty
        Dim bMatch As Boolean
        Dim WinInfo As New WindowInfo_WNAIV470(ourWindow)
        ' Setup for any custom functions that will be used
        Dim cpvAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Grille Bar Spacing
        ' Compare: Grille Bar Position (Glass) EqualTo(Is equal to) 5
        bMatch = (WinInfo.iGPI = 5)


        If bMatch = True Then
            ' The custom routine is chosen by this name string. The same name is written to
            ' the history log with rule 28301.
            strValue = CustomBOMValue("GetGrillBarSpacing", New NonCS_BillOfMaterials.CustomBOMValueParam(cpvAttributes))
            rcString = strValue
            AddHistoryLogEntryCustomFunctionRule(28301, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            "GetGrillBarSpacing")
        End If

        'Return the Value
        Return rcString

    End Function

#Region "Get Window Instruction Case 251"
    ''' <summary>
    ''' Grille application text for template 251. It is built in three steps: the grille type,
    ''' then an optional spacer-bar suffix, then an override to a single space for interior-row
    ''' assemblies of series 18 or 1 with thermo glazing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case251(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Initialize the Return Value
        Dim rcString As String = String.Empty
        'Create Variables to Hold Objects
        Dim ourWindow As AWindow = SourceWindow
        Dim ourItem As MIREVELWrapping = Nothing
        Dim ourGrilleApp As AGrilleApp = Nothing
        'Set Object To Default To Wrapping of Item in Case it is Nothing
        ourItem = ourWindow.ParentWrapping
        ourGrilleApp = ourWindow.Grilleapp
        Dim ourObject As BOMRule = New BOMRule
        ourObject.Window = ourWindow
        ourObject.Wrapping = ourItem
        ourObject.GrilleApp = ourGrilleApp
        Dim strValue As String = String.Empty
        Dim GrilleAppInfo As New GrilleAppInfo_WNAIV251(ourGrilleApp)
        Dim bMatch As Boolean
        Dim WinInfo As New WindowInfo_WNAIV251(ourWindow)
        ' Setup for any custom functions that will be used
        Dim cpvAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Case 0
        ' Compare: Grille Application Type is set
        bMatch = (GrilleAppInfo.iGAI <> 0)

        ' An application type of 0 means no type is set. In that case rcString stays empty
        ' here, and the spacer-bar rules below cannot match because they need type 6 or 7.
        If bMatch = True Then
            strValue = GetWindowGrilleAppType(cpvAttributes)
            rcString = strValue
            AddHistoryLogEntryVirtualFunctionRule(8364, rcString, AssemblyID, InstructionID,
                -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
                "Get Window Grille App Type")
        End If

        ' Case 2 
        ourObject.SetMainProperties(54553, 0, 251, 0, 0, 0)

        ' Compare: Act Select (Spacer Bar Included) EqualTo(Is equal to) Yes
        ' Compare: Grille Application Type EqualTo(Is equal to) 6

        bMatch = CSRuleVariableValue(ourObject, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV1_ga_SpacerBarIncludedAnswer, RuleSections.rsCurrentAnswer, "", "Spacer Bar Included")) = "Yes" AndAlso
        CBool(GrilleAppInfo.iGAI = 6)

        If bMatch = False Then
            ' Compare: Act Select (Spacer Bar Included) EqualTo(Is equal to) Yes
            ' Compare: Grille Application Type EqualTo(Is equal to) 7
            bMatch = CSRuleVariableValue(ourObject, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV1_ga_SpacerBarIncludedAnswer, RuleSections.rsCurrentAnswer, "", "Spacer Bar Included")) = "Yes" AndAlso
        CBool(GrilleAppInfo.iGAI = 7)

        End If


        ' Only application types 6 and 7 reach here. Both are non-zero, so Case 0 has already
        ' set rcString, and this text is appended to the grille type. A "Yes" answer and a
        ' "No" answer exclude each other, so at most one of the two suffixes is added.
        If bMatch = True Then
            strValue = " w/ Spacer Bar"
            rcString += strValue
            AddHistoryLogEntryStandardValueRule(54553, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAppended, BomHistoryTargets.btInstruction,
            " w/ Spacer Bar")
        End If

        ' Case 3 
        ourObject.SetMainProperties(88253, 0, 251, 0, 0, 0)

        ' Compare: Act Select (Spacer Bar Included) EqualTo(Is equal to) No
        ' Compare: Grille Application Type EqualTo(Is equal to) 6

        bMatch = CSRuleVariableValue(ourObject, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV1_ga_SpacerBarIncludedAnswer, RuleSections.rsCurrentAnswer, "", "Spacer Bar Included")) = "No" AndAlso
        CBool(GrilleAppInfo.iGAI = 6)

        If bMatch = False Then
            ' Compare: Act Select (Spacer Bar Included) EqualTo(Is equal to) No
            ' Compare: Grille Application Type EqualTo(Is equal to) 7

            bMatch = CSRuleVariableValue(ourObject, New RuleVariable("QV1_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV1_ga_SpacerBarIncludedAnswer, RuleSections.rsCurrentAnswer, "", "Spacer Bar Included")) = "No" AndAlso
        CBool(GrilleAppInfo.iGAI = 7)

        End If

        If bMatch = True Then
            ' The leading space is part of the value and of the logged text. For a grille type
            ' "X", the result is "X No Spacer Bar".
            strValue = " No Spacer Bar"
            rcString += strValue
            AddHistoryLogEntryStandardValueRule(88253, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAppended, BomHistoryTargets.btInstruction,
            " No Spacer Bar")
        End If

        'SET QUESTION CURRENT VALUE
        ourObject.SetMainProperties(74725, 0, 251, 0, 0, 0)

        'A certain condition for this case to be performed
        bMatch = (WinInfo.iSeriesID = 18) AndAlso
                CSRuleVariableValue(ourObject, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WinInfo.QV3_Glass_GlazingMethodAnswer, RuleSections.rsCurrentAnswer, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        'if a condition is matched (bMatch = True)

        If bMatch = True Then
            ' The flag lives on WinInfo, and WinInfo is built new on each call, so the custom
            ' condition runs at most once per call. Store the value before clearing the flag.
            ' If the order were reversed, the flag would be cleared even when CustomCondition
            ' throws.
            If WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                ' Property for custom function (DoesAssemblyNameContainInteriorRow) has not been set so call it once and then use this value going forward
                WinInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(cpvAttributes))
                WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bMatch = WinInfo.CF_DoesAssemblyNameContainInteriorRow
        End If 'A certain condition for this case to be performed

        ' (bMatch = False)
        If bMatch = False Then
            'A certain condition for this case to be performed
            bMatch = (WinInfo.iSeriesID = 1) AndAlso
                CSRuleVariableValue(ourObject, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WinInfo.QV3_Glass_GlazingMethodAnswer, RuleSections.rsCurrentAnswer, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
            'if a condition is matched (bMatch = True)

            If bMatch = True Then
                ' This branch shares the cache with the series 18 branch above. Series 18 and
                ' series 1 exclude each other, and AndAlso skips the glazing and custom checks
                ' when the series differs, so only one branch ever reaches the custom
                ' condition.
                If WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    ' Property for custom function (DoesAssemblyNameContainInteriorRow) has not been set so call it once and then use this value going forward
                    WinInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(cpvAttributes))
                    WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatch = WinInfo.CF_DoesAssemblyNameContainInteriorRow
            End If 'A certain condition for this case to be performed
        End If
        ' When the interior-row rule matches, the whole text becomes a single space. This
        ' drops the grille type and any spacer-bar suffix added above. It is logged as added,
        ' not appended.
        If bMatch = True Then
            strValue = " "
            rcString = strValue
            AddHistoryLogEntryStandardValueRule(74725, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            " ")
        End If


        'Return the value
        Return rcString

    End Function
#End Region

#Region "Get Window Instruction Case 256"
    ''' <summary>
    ''' Grille colour for template 256. The steps run in order, and each match replaces
    ''' rcString. First comes the looked-up base colour, then "White" for painted
    ''' configurations, then a single space for the interior-row case.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case256(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Initialize the Return Value
        Dim rcString As String = String.Empty
        'Create Variables to Hold Objects
        Dim ourWindow As AWindow = SourceWindow
        Dim ourItem As MIREVELWrapping = Nothing
        Dim ourGrilleApp As AGrilleApp = Nothing
        'Set Object To Default To Wrapping of Item in Case it is Nothing
        ourItem = ourWindow.ParentWrapping
        ourGrilleApp = ourWindow.Grilleapp
        Dim ourObject As BOMRule = New BOMRule
        ourObject.Window = ourWindow
        ourObject.Wrapping = ourItem
        ourObject.GrilleApp = ourGrilleApp
        Dim strValue As String
        Dim colorValue As String = String.Empty
        strValue = ""
        Dim GrilleAppInfo As New GrilleAppInfo_WNAIV256(ourGrilleApp)
        Dim bMatch As Boolean
        Dim WinInfo As New WindowInfo_WNAIV256(ourWindow)
        ' Setup for any custom functions that will be used
        Dim cpvAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Get color
        ourObject.SetMainProperties(8365, 0, 256, 0, 0, 0)

        bMatch = True


        ' This is always true, so the looked-up colour is the default result that later rules
        ' may replace.
        If bMatch = True Then
            ' Sets the lookup properties on the shared rule object before the colour answer is
            ' read below.
            ourObject.SetLookupProperties(118, 139, "Glass Grill Base Color")
            strValue = CSRuleVariableValue(ourObject, New RuleVariable("QV1_ga_GrilleColorAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV1_ga_GrilleColorAnswer, RuleSections.rsCurrentAnswerConstant, "", "Grille Color"))
            ' The attribute key "139" is the same number passed to SetLookupProperties above.
            ' The colour answer is read with rsCurrentAnswerConstant, while the other
            ' comparisons in this file use rsCurrentAnswer.
            colorValue = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(strValue, String.Empty, String.Empty, "139")

            rcString = colorValue
            AddHistoryLogEntryLookupTableRule(8365, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            "Glass Grill Base Color")
        End If


        ourObject.SetMainProperties(51772, 0, 256, 0, 0, 0)

        ' Compare: Act Select (Painted grill configuration) EqualTo(Is equal to) Painted Interior and Exterior
        bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.rsCurrentAnswer, "", "Painted grill configuration")) = "Painted Interior and Exterior")

        If bMatch = False Then
            ' Compare: Act Select (Painted grill configuration) EqualTo(Is equal to) Painted Exterior And Interior Different Colors
            bMatch = (CSRuleVariableValue(ourObject, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.rsCurrentAnswer, "", "Painted grill configuration")) = "Painted Exterior And Interior Different Colors")
        End If


        ' Both painted configurations give "White", which replaces the looked-up colour.
        If bMatch = True Then
            colorValue = "White"
            rcString = colorValue
            AddHistoryLogEntryStandardValueRule(51772, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            "White")
        End If


        'SET QUESTION CURRENT VALUE
        ourObject.SetMainProperties(74728, 0, 256, 0, 0, 0)

        'A certain condition for this case to be performed
        bMatch = (WinInfo.iSeriesID = 18) AndAlso (CSRuleVariableValue(ourObject, New RuleVariable("QV4_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WinInfo.QV4_Glass_GlazingMethodAnswer, RuleSections.rsCurrentAnswer, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")

        'if a condition is matched (bMatch = True)
        If bMatch = True Then
            ' Same one-call cache as in Case 251. It is fresh per call because WinInfo is
            ' built new above.
            If WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                ' Property for custom function (DoesAssemblyNameContainInteriorRow) has not been set so call it once and then use this value going forward
                WinInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(cpvAttributes))
                WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bMatch = WinInfo.CF_DoesAssemblyNameContainInteriorRow
        End If 'A certain condition for this case to be performed

        ' (bMatch = False)
        If bMatch = False Then
            'A certain condition for this case to be performed
            bMatch = (WinInfo.iSeriesID = 1) AndAlso (CSRuleVariableValue(ourObject, New RuleVariable("QV4_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WinInfo.QV4_Glass_GlazingMethodAnswer, RuleSections.rsCurrentAnswer, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")

            'if a condition is matched (bMatch = True)

            If bMatch = True Then
                If WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    ' Property for custom function (DoesAssemblyNameContainInteriorRow) has not been set so call it once and then use this value going forward
                    WinInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(cpvAttributes))
                    WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatch = WinInfo.CF_DoesAssemblyNameContainInteriorRow
            End If 'A certain condition for this case to be performed
        End If
        ' The single space replaces both the looked-up colour and "White".
        If bMatch = True Then
            colorValue = " "
            rcString = colorValue
            AddHistoryLogEntryStandardValueRule(74728, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            " ")
        End If


        'Return the value
        Return rcString

    End Function
#End Region

    ''' <summary>
    ''' Grille division type for template 590. The glass question value is the default, and
    ''' interior-row assemblies of series 18 or 1 with thermo glazing get a single space
    ''' instead.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case590(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        'Initialize the Return Value
        Dim rcString As String = String.Empty
        'Create Variables to Hold Objects
        Dim ourWindow As AWindow = SourceWindow
        Dim ourItem As MIREVELWrapping = Nothing
        Dim ourGrilleApp As AGrilleApp = Nothing
        'Set Object To Default To Wrapping of Item in Case it is Nothing
        ourItem = ourWindow.ParentWrapping
        ourGrilleApp = ourWindow.Grilleapp
        Dim ourObject As BOMRule = New BOMRule
        ourObject.Window = ourWindow
        ourObject.Wrapping = ourItem
        ourObject.GrilleApp = ourGrilleApp
        Dim strValue As String = String.Empty
        Dim bMatch As Boolean
        Dim WinInfo As New WindowInfo_WNAIV590(ourWindow)
        ' Setup for any custom functions that will be used
        Dim cpvAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        bMatch = True

        ' This always runs. The glass question value replaces the custom-function value before
        ' anything reads rcString, so only the glass value can be returned. Both values are
        ' still logged, in this order.
        If bMatch = True Then
            strValue = CustomBOMValue(
                        "GetGrillDivisionType", New NonCS_BillOfMaterials.CustomBOMValueParam(cpvAttributes))
            rcString = strValue
            AddHistoryLogEntryCustomFunctionRule(48217, rcString, AssemblyID, InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            "GetGrillDivisionType")

            ' The value is read from the "Left Glass" section.
            strValue = GetGlassQuestionCurrentStringValue(cpvAttributes,
                                        "Left Glass", "Grille Division Type")
            rcString = strValue
            AddHistoryLogEntryVirtualFunctionRule(48793, rcString, AssemblyID,
            InstructionID,
            -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
            "Get Question String Value (Glass)", "Left Glass", "Grille Division Type")
        End If


        'SET QUESTION CURRENT VALUE
        ourObject.SetMainProperties(74729, 0, 590, 0, 0, 0)

        'A certain condition for this case to be performed

        bMatch = (WinInfo.iSeriesID = 18) AndAlso (CSRuleVariableValue(ourObject, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WinInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.rsCurrentAnswer, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")


        'if a condition is matched (bMatch = True)
        If bMatch = True Then
            ' Cached the same way as in Case 251: the custom condition runs at most once for
            ' this call.
            If WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                ' Property for custom function (DoesAssemblyNameContainInteriorRow) has not been set so call it once and then use this value going forward
                WinInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(cpvAttributes))
                WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bMatch = WinInfo.CF_DoesAssemblyNameContainInteriorRow
        End If 'A certain condition for this case to be performed

        ' (bMatch = False)
        If bMatch = False Then
            'A certain condition for this case to be performed
            bMatch = (WinInfo.iSeriesID = 1) AndAlso (CSRuleVariableValue(ourObject, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WinInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.rsCurrentAnswer, "Glass", "Glazing Method")) = "Thermo Exterior & Interior")

            'if a condition is matched (bMatch = True)
            If bMatch = True Then
                If WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    ' Property for custom function (DoesAssemblyNameContainInteriorRow) has not been set so call it once and then use this value going forward
                    WinInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(cpvAttributes))
                    WinInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bMatch = WinInfo.CF_DoesAssemblyNameContainInteriorRow
            End If 'A certain condition for this case to be performed
        End If
        ' The single space replaces the division type read above.
        If bMatch = True Then
            strValue = " "
            rcString = strValue
            AddHistoryLogEntryStandardValueRule(74729, rcString, AssemblyID, InstructionID,
                -1, -1, BomHistoryActions.baAdded, BomHistoryTargets.btInstruction,
                " ")
        End If
        Return rcString

    End Function


End Class
