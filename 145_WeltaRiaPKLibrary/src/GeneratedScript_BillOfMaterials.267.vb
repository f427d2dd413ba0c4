' Computes bill-of-materials instruction values for a window as strings, one private function per
' instruction case (413, 492 and 821), returning an empty string when no rule applies. Each
' function binds a new BOMRule to the source window, its parent wrapping and its grille app, then
' evaluates its rules strictly in source order. Every rule that passes overwrites the running
' result and adds a history entry, so the last passing rule decides the return value. Cases 413
' and 492 gate on custom conditions cached on a per-call window-info object and fetch their values
' through DataAccess.LookupAttribute with "||"-joined keys. Case 821 only assigns fixed codes.
Imports ZALDETIA.Wex.OpenAccess
Imports ZALDETIA.DataServices.DataFactoryServices
Imports ZALDETIA.Services
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.IntegrationLibrary
Imports ZALDETIA.DataServices
Imports ZALDETIA.Wex.Implementation
Imports WeltaRia.PKLibrary.PK3.DynamicBOM
Imports ZALDETIA.DataServices.LanguageServices
Imports ZALDETIA.Engine
Imports WeltaRia.PKLibrary.PK1.BOMSetup
Imports ZALDETIA.Wex.Model
Imports ZALDETIA.Wex.EnterprisePortal.Extensions.MacroProcessing
Imports WeltaRia.PKLibrary.PK2.Integration
Imports ZALDETIA.Wex.View
Imports ZALDETIA.Modules
Imports ZALDETIA.Modules.SpecialForms
Imports ZALDETIA.Modules.UserReports

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Runs three width-gated lookup rules in order (30, 32, 34) and returns the value of the last
    ''' one whose custom condition holds. If none holds, the result stays String.Empty and no
    ''' history entry is written.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case413(ByVal SourceWindow As AWindow, _
ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer) As String
        Dim l_Grilleapp As AGrilleApp
        Dim l_History As BOMLookupRoutineAttributes
        Dim l_Rule As BOMRule
        Dim l_Window As AWindow
        Dim l_Wrapping As MIREVELWrapping
        Dim l_ReturnValue As String = String.Empty
        l_Window = SourceWindow
        l_Wrapping = Nothing
        l_Grilleapp = Nothing
        ' SourceWindow must not be Nothing, because its ParentWrapping and Grilleapp are read here
        ' without a check; the rule needs both so that later variable reads see the same window
        ' context.
        l_Wrapping = l_Window.ParentWrapping
        l_Grilleapp = l_Window.Grilleapp
        ' One rule object serves every block below; each block overwrites its main and lookup
        ' properties before reading variables, so reads always use the settings of the block that
        ' is running.
        l_Rule = New BOMRule
        l_Rule.Window = l_Window
        l_Rule.Wrapping = l_Wrapping
        l_Rule.GrilleApp = l_Grilleapp
        Dim strSKU As String = String.Empty
        ' These three strings are the three key parts handed to LookupAttribute; each block first
        ' assigns them without concatenation, so nothing carries over from an earlier block.
        Dim v_ProductBrand As String = ""
        Dim v_GE As String = ""
        Dim v_jambWidth As String = ""
        ' Built from the window on each call; its CFNotSet_ flags make each custom condition run
        ' at most once on this instance, even when several blocks test it.
        Dim l_Info As New WindowInfo_WNAIV413(l_Window)
        ' Wraps the window and assembly id; it is passed into every CustomCondition call this
        ' function makes.
        l_History = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Tags the shared rule with the same number that this block's history entry logs, before
        ' any variable is read in the block.
        l_Rule.SetMainProperties(28753, 0, 413, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        If l_Info.CFNotSet_IsSlabCallWidth30 Then
            l_Info.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomBOMValueConditionParam(l_History))
            l_Info.CFNotSet_IsSlabCallWidth30 = False
        End If
        If l_Info.CF_IsSlabCallWidth30 Then
            ' The second number matches the table argument "282" given to LookupAttribute below,
            ' and the name matches the one written to history.
            l_Rule.SetLookupProperties(248, 282, "ID Syvalix SKU 30")
            ' Key composition: part one is product branding joined with operation/venting, part
            ' two is door glass family joined with standard glazing method, and part three is jamb
            ' width alone; answers X and Y become "X||Y".
            v_ProductBrand = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding"))
            v_GE = CSRuleVariableValue(l_Rule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.QuestionVariable, "Door Panel", "Door Glass Family"))
            v_jambWidth = CSRuleVariableValue(l_Rule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV6_Frame_JambWidthAnswer, RuleSections.QuestionVariable, "Frame", "Jamb Width"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV7_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV7_UnitType_OperationVentingAnswer, RuleSections.QuestionVariable, "Unit Type", "Operation / Venting"))
            v_GE = v_GE & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV8_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV8_DoorPanel_StandardGlazingMethodAnswer, RuleSections.QuestionVariable, "Door Panel", "Standard Glazing Method"))
            ' Whatever the lookup returns, including an empty string, becomes the result without
            ' further checks.
            strSKU = DataAccess.LookupAttribute(v_ProductBrand, v_GE, v_jambWidth, "282")
            l_ReturnValue = strSKU
            AddHistoryLogEntryLookupTableRule(28753, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "ID Syvalix SKU 30")
        Else
        End If
        ' Same shape as the width-30 block but for width 32; if both conditions hold, this later
        ' value replaces the earlier one.
        l_Rule.SetMainProperties(28754, 0, 413, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        If l_Info.CFNotSet_IsSlabCallWidth32 Then
            l_Info.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomBOMValueConditionParam(l_History))
            l_Info.CFNotSet_IsSlabCallWidth32 = False
        End If
        If l_Info.CF_IsSlabCallWidth32 Then
            l_Rule.SetLookupProperties(249, 283, "ID Syvalix SKU 32")
            v_ProductBrand = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding"))
            v_GE = CSRuleVariableValue(l_Rule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.QuestionVariable, "Door Panel", "Door Glass Family"))
            v_jambWidth = CSRuleVariableValue(l_Rule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV6_Frame_JambWidthAnswer, RuleSections.QuestionVariable, "Frame", "Jamb Width"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV7_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV7_UnitType_OperationVentingAnswer, RuleSections.QuestionVariable, "Unit Type", "Operation / Venting"))
            v_GE = v_GE & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV8_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV8_DoorPanel_StandardGlazingMethodAnswer, RuleSections.QuestionVariable, "Door Panel", "Standard Glazing Method"))
            strSKU = DataAccess.LookupAttribute(v_ProductBrand, v_GE, v_jambWidth, "283")
            l_ReturnValue = strSKU
            AddHistoryLogEntryLookupTableRule(28754, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "ID Syvalix SKU 32")
        Else
        End If
        ' Width-34 variant; as the last block it wins over the 30 and 32 results whenever its
        ' condition holds.
        l_Rule.SetMainProperties(28755, 0, 413, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        If l_Info.CFNotSet_IsSlabCallWidth34 Then
            l_Info.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomBOMValueConditionParam(l_History))
            l_Info.CFNotSet_IsSlabCallWidth34 = False
        End If
        If l_Info.CF_IsSlabCallWidth34 Then
            l_Rule.SetLookupProperties(250, 284, "ID Syvalix SKU 34")
            v_ProductBrand = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding"))
            v_GE = CSRuleVariableValue(l_Rule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.QuestionVariable, "Door Panel", "Door Glass Family"))
            v_jambWidth = CSRuleVariableValue(l_Rule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV6_Frame_JambWidthAnswer, RuleSections.QuestionVariable, "Frame", "Jamb Width"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV7_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV7_UnitType_OperationVentingAnswer, RuleSections.QuestionVariable, "Unit Type", "Operation / Venting"))
            v_GE = v_GE & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV8_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV8_DoorPanel_StandardGlazingMethodAnswer, RuleSections.QuestionVariable, "Door Panel", "Standard Glazing Method"))
            strSKU = DataAccess.LookupAttribute(v_ProductBrand, v_GE, v_jambWidth, "284")
            l_ReturnValue = strSKU
            AddHistoryLogEntryLookupTableRule(28755, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "ID Syvalix SKU 34")
        Else
        End If
        ' Returns the value of the last block that ran, or String.Empty if no width condition
        ' held.
        GetWindowInstructionValue_Case413 = l_ReturnValue
    End Function

    ''' <summary>
    ''' Runs the same three width-gated lookups as case 413 against tables 285 to 287, then a fourth
    ''' rule for one branding and glazing combination at width 32 or 36; the last passing rule
    ''' decides the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case492(ByVal SourceWindow As AWindow, _
ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer) As String
        Dim l_Grilleapp As AGrilleApp
        Dim l_History As BOMLookupRoutineAttributes
        Dim l_Rule As BOMRule
        Dim l_Window As AWindow
        Dim l_Wrapping As MIREVELWrapping
        Dim l_ReturnValue As String = String.Empty
        l_Window = SourceWindow
        l_Wrapping = Nothing
        l_Grilleapp = Nothing
        l_Wrapping = l_Window.ParentWrapping
        l_Grilleapp = l_Window.Grilleapp
        l_Rule = New BOMRule
        l_Rule.Window = l_Window
        l_Rule.Wrapping = l_Wrapping
        l_Rule.GrilleApp = l_Grilleapp
        Dim strUPC As String = String.Empty
        Dim v_ProductBrand As String = ""
        Dim v_GE As String = ""
        Dim v_jambWidth As String = ""
        ' Holds the combined outcome of the two-part condition of the fourth rule.
        Dim lbCondition As Boolean
        Dim l_Info As New WindowInfo_WNAIV492(l_Window)
        l_History = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        l_Rule.SetMainProperties(28756, 0, 492, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        If l_Info.CFNotSet_IsSlabCallWidth30 Then
            l_Info.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomBOMValueConditionParam(l_History))
            l_Info.CFNotSet_IsSlabCallWidth30 = False
        End If
        ' Width-30 block; the result stays in force only if no later block also passes.
        If l_Info.CF_IsSlabCallWidth30 Then
            l_Rule.SetLookupProperties(251, 285, "ID Syvalix UPC 30")
            v_ProductBrand = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding"))
            v_GE = CSRuleVariableValue(l_Rule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.QuestionVariable, "Door Panel", "Door Glass Family"))
            v_jambWidth = CSRuleVariableValue(l_Rule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV6_Frame_JambWidthAnswer, RuleSections.QuestionVariable, "Frame", "Jamb Width"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV7_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV7_UnitType_OperationVentingAnswer, RuleSections.QuestionVariable, "Unit Type", "Operation / Venting"))
            v_GE = v_GE & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV8_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV8_DoorPanel_StandardGlazingMethodAnswer, RuleSections.QuestionVariable, "Door Panel", "Standard Glazing Method"))
            strUPC = DataAccess.LookupAttribute(v_ProductBrand, v_GE, v_jambWidth, "285")
            l_ReturnValue = strUPC
            AddHistoryLogEntryLookupTableRule(28756, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "ID Syvalix UPC 30")
        Else
        End If
        l_Rule.SetMainProperties(28757, 0, 492, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        If l_Info.CFNotSet_IsSlabCallWidth32 Then
            l_Info.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomBOMValueConditionParam(l_History))
            l_Info.CFNotSet_IsSlabCallWidth32 = False
        End If
        ' Evaluating width 32 here clears its NotSet flag, so the fourth rule below reuses this
        ' cached result instead of calling CustomCondition again.
        If l_Info.CF_IsSlabCallWidth32 Then
            l_Rule.SetLookupProperties(252, 286, "ID Syvalix UPC 32")
            v_ProductBrand = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding"))
            v_GE = CSRuleVariableValue(l_Rule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.QuestionVariable, "Door Panel", "Door Glass Family"))
            v_jambWidth = CSRuleVariableValue(l_Rule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV6_Frame_JambWidthAnswer, RuleSections.QuestionVariable, "Frame", "Jamb Width"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV7_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV7_UnitType_OperationVentingAnswer, RuleSections.QuestionVariable, "Unit Type", "Operation / Venting"))
            v_GE = v_GE & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV8_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV8_DoorPanel_StandardGlazingMethodAnswer, RuleSections.QuestionVariable, "Door Panel", "Standard Glazing Method"))
            strUPC = DataAccess.LookupAttribute(v_ProductBrand, v_GE, v_jambWidth, "286")
            l_ReturnValue = strUPC
            AddHistoryLogEntryLookupTableRule(28757, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "ID Syvalix UPC 32")
        Else
        End If
        l_Rule.SetMainProperties(28758, 0, 492, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        If l_Info.CFNotSet_IsSlabCallWidth34 Then
            l_Info.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomBOMValueConditionParam(l_History))
            l_Info.CFNotSet_IsSlabCallWidth34 = False
        End If
        ' Width-34 block; it is not the final word, because the fourth rule can still overwrite
        ' its value.
        If l_Info.CF_IsSlabCallWidth34 Then
            l_Rule.SetLookupProperties(253, 287, "ID Syvalix UPC 34")
            v_ProductBrand = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.QuestionVariable, "Unit Type", "Product Branding"))
            v_GE = CSRuleVariableValue(l_Rule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.QuestionVariable, "Door Panel", "Door Glass Family"))
            v_jambWidth = CSRuleVariableValue(l_Rule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV6_Frame_JambWidthAnswer, RuleSections.QuestionVariable, "Frame", "Jamb Width"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV7_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV7_UnitType_OperationVentingAnswer, RuleSections.QuestionVariable, "Unit Type", "Operation / Venting"))
            v_GE = v_GE & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV8_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV8_DoorPanel_StandardGlazingMethodAnswer, RuleSections.QuestionVariable, "Door Panel", "Standard Glazing Method"))
            strUPC = DataAccess.LookupAttribute(v_ProductBrand, v_GE, v_jambWidth, "287")
            l_ReturnValue = strUPC
            AddHistoryLogEntryLookupTableRule(28758, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "ID Syvalix UPC 34")
        Else
        End If
        ' The fourth rule passes when branding is "Classic" and glazing type is "Esquire Glass"
        ' and either width 32 or width 36 holds.
        l_Rule.SetMainProperties(47007, 0, 492, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        lbCondition = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Classic" AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV9_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV9_DoorPanel_StandardGlazingTypeAnswer, RuleSections.Condition, "Door Panel", "Standard Glazing Type")) = "Esquire Glass"
        ' First alternative: the string test passed, so width 32 decides; lbCondition drops to
        ' False if width 32 does not hold.
        If lbCondition Then
            If l_Info.CFNotSet_IsSlabCallWidth32 Then
                l_Info.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomBOMValueConditionParam(l_History))
                l_Info.CFNotSet_IsSlabCallWidth32 = False
            End If
            lbCondition = l_Info.CF_IsSlabCallWidth32
        End If
        ' Second alternative, tried only if the first failed: the string tests are read again,
        ' then width 36 decides. Example: Classic, Esquire Glass, width 32 False and width 36 True
        ' gives False from the first part and True from the second.
        If Not lbCondition Then
            lbCondition = CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Classic" AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV9_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV9_DoorPanel_StandardGlazingTypeAnswer, RuleSections.Condition, "Door Panel", "Standard Glazing Type")) = "Esquire Glass"
            If lbCondition Then
                ' Width 36 is not tested by any earlier block, so its first evaluation can only
                ' happen here.
                If l_Info.CFNotSet_IsSlabCallWidth36 Then
                    l_Info.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomBOMValueConditionParam(l_History))
                    l_Info.CFNotSet_IsSlabCallWidth36 = False
                End If
                lbCondition = l_Info.CF_IsSlabCallWidth36
            End If
        End If
        ' When this passes it overwrites any earlier block; with Classic, Esquire Glass and width
        ' 32 True, the value from table "286" is replaced by the one from table "336".
        If lbCondition Then
            ' The three reused variables hold other answers in this block than in the earlier
            ' ones.
            l_Rule.SetLookupProperties(290, 336, "ID Kent Esquire UPC")
            ' Part one becomes jamb width, brickmould or nail fin, then operation/venting; part
            ' two becomes frame thickness and sill depth; part three becomes exterior frame
            ' material and standard glazing type, each joined with "||".
            v_ProductBrand = CSRuleVariableValue(l_Rule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV6_Frame_JambWidthAnswer, RuleSections.QuestionVariable, "Frame", "Jamb Width"))
            v_GE = CSRuleVariableValue(l_Rule, New RuleVariable("QV10_Frame_FrameThicknessAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV10_Frame_FrameThicknessAnswer, RuleSections.QuestionVariable, "Frame", "Frame Thickness"))
            v_jambWidth = CSRuleVariableValue(l_Rule, New RuleVariable("QV11_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV11_Frame_ExteriorFrameMaterialAnswer, RuleSections.QuestionVariable, "Frame", "Exterior Frame Material"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV12_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV12_Frame_BrickmouldorNailFinAnswer, RuleSections.QuestionVariable, "Frame", "Brickmould or Nail Fin"))
            v_GE = v_GE & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV13_Frame_SillDepthAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV13_Frame_SillDepthAnswer, RuleSections.QuestionVariable, "Frame", "Sill Depth"))
            v_jambWidth = v_jambWidth & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV9_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV9_DoorPanel_StandardGlazingTypeAnswer, RuleSections.QuestionVariable, "Door Panel", "Standard Glazing Type"))
            v_ProductBrand = v_ProductBrand & "||" & CSRuleVariableValue(l_Rule, New RuleVariable("QV7_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV7_UnitType_OperationVentingAnswer, RuleSections.QuestionVariable, "Unit Type", "Operation / Venting"))
            ' The key parts are passed in the same order as in the earlier blocks, but with the
            ' different contents assembled above.
            strUPC = DataAccess.LookupAttribute(v_ProductBrand, v_GE, v_jambWidth, "336")
            l_ReturnValue = strUPC
            AddHistoryLogEntryLookupTableRule(47007, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "ID Kent Esquire UPC")
        Else
        End If
        ' Returns the last value set, or String.Empty when none of the four rules passed.
        GetWindowInstructionValue_Case492 = l_ReturnValue
    End Function

    ''' <summary>
    ''' Returns a two-letter code: "FX" is set unconditionally, then three independent checks may
    ''' overwrite it in order, each logging its own history entry. Example: series 18 with iPType 27
    ''' gives "FX", then "MO", then "FX" again, so "FX" is returned with three entries logged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case821(ByVal SourceWindow As AWindow, _
ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer) As String
        Dim l_Grilleapp As AGrilleApp
        Dim l_Rule As BOMRule
        Dim l_Window As AWindow
        Dim l_Wrapping As MIREVELWrapping
        Dim l_ReturnValue As String = String.Empty
        l_Window = SourceWindow
        l_Wrapping = Nothing
        l_Grilleapp = Nothing
        l_Wrapping = l_Window.ParentWrapping
        l_Grilleapp = l_Window.Grilleapp
        l_Rule = New BOMRule
        l_Rule.Window = l_Window
        l_Rule.Wrapping = l_Wrapping
        l_Rule.GrilleApp = l_Grilleapp
        Dim lsResult As String = String.Empty
        Dim l_Info As New WindowInfo_WNAIV821(l_Window)
        ' Always runs, so the function never returns an empty string; this default is logged as
        ' its own history entry.
        If True Then
            lsResult = "FX"
            l_ReturnValue = lsResult
            AddHistoryLogEntryStandardValueRule(68903, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "FX")
        End If
        ' Assemblies 172 and 173 always qualify. Assemblies 130 and 131 with base type 24 qualify
        ' on the matching left or right answer. With base type 25, assembly 132 needs either
        ' center-operating answer, while 130 and 131 need an answer that is neither. AndAlso
        ' short-circuits, so the question variable is read only after the assembly and base-type
        ' tests pass.
        l_Rule.SetMainProperties(68904, 0, 821, 0, 0, 0)
        '//WE FOUND A RULE THAT IS SUPPOSED TO RUN HERE
        If (AssemblyID = 130 AndAlso l_Info.iBasePType = 24 AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") _
            OrElse (AssemblyID = 131 AndAlso l_Info.iBasePType = 24 AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") _
            OrElse AssemblyID = 172 OrElse AssemblyID = 173 _
            OrElse (AssemblyID = 132 AndAlso l_Info.iBasePType = 25 AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") _
            OrElse (AssemblyID = 131 AndAlso l_Info.iBasePType = 25 AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left") _
            OrElse (AssemblyID = 130 AndAlso l_Info.iBasePType = 25 AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left") _
            OrElse (AssemblyID = 132 AndAlso l_Info.iBasePType = 25 AndAlso CSRuleVariableValue(l_Rule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QuestionVariable, l_Info.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then
            ' Replaces the "FX" default; a later series or type check can still change it.
            lsResult = "MO"
            l_ReturnValue = lsResult
            AddHistoryLogEntryStandardValueRule(68904, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "MO")
        End If
        ' Series 1 or 18 forces "MO" whatever the assembly check above decided, and it is logged
        ' under its own rule number.
        If l_Info.iSeriesID = 18 OrElse l_Info.iSeriesID = 1 Then
            lsResult = "MO"
            l_ReturnValue = lsResult
            AddHistoryLogEntryStandardValueRule(68902, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "MO")
        End If
        ' Runs last, so iPType 27 always ends with "FX", even after either "MO" rule has passed.
        If l_Info.iPType = 27 Then
            lsResult = "FX"
            l_ReturnValue = lsResult
            AddHistoryLogEntryStandardValueRule(72427, l_ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSet, BomHistoryTargets.CurrentWindow, "FX")
        End If
        ' Returns the code set by the last check that passed, which is "FX" when none of the later
        ' checks passes.
        GetWindowInstructionValue_Case821 = l_ReturnValue
    End Function
End Class
