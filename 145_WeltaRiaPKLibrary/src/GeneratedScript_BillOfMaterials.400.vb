' Builds a part-ID string for window case 501 by walking a tree of bill-of-materials rules, each
' stage deciding from the window's question answers which deeper stage runs. The running result rc
' is passed by value into every stage and handed back as the return value, so each caller must
' assign the returned string back to rc or lose the stage's changes. Before testing a condition, a
' stage calls SetMainProperties on the shared oRule, and oRule is then passed into the condition
' checks and child calls that follow. Stages that change rc also write a history entry with the
' rule number and the text involved.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Array
Imports System.Windows.Forms
Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataLayer.WoodWorks
Imports ZALDETIA.ProgrammableCore
Imports ZALDETIA.ProgrammableCLR
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Entry stage: may seed rc with a fixed prefix, then runs up to two independent rule branches
    ''' whose results build on that value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R82420(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tmpString As String = System.String.Empty
        ' For series 18 the incoming rc is replaced, not appended to, so any earlier value is
        ' discarded and later stages append to "L---"; the history entry records this as an Added
        ' value.
        If (winProps.iSeriesID = 18) Then
            tmpString = "L---"
            rc = tmpString
            Me.AddHistoryLogEntryStandardValueRule(82419, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Value, "L---")
        End If
        'new rule
        oRule.SetMainProperties(84371, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this is four alternatives joined by OrElse; any
        ' one passing sends control to the next stage. Half Door needs Handle Cut plus Left on
        ' either Screen Side or Luma Panel Setup, while Complete Door also needs Interior Track.
        ' Example: Half Door, Handle Cut and Screen Side Left passes on the first alternative,
        ' even if Luma Screen Configuration is unanswered.
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Unknown, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.Unknown, "Hardware", "Cut Panel Handle")) = "Handle Cut" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV16_Screen_ScreenSideAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV16_Screen_ScreenSideAnswer, RuleSections.Unknown, "Screen", "Screen Side")) = "Left" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Unknown, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.Unknown, "Hardware", "Cut Panel Handle")) = "Handle Cut" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV17_Screen_LumaPanelSetupAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV17_Screen_LumaPanelSetupAnswer, RuleSections.Unknown, "Screen", "Luma Panel Setup")) = "Left" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Unknown, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.Unknown, "Hardware", "Cut Panel Handle")) = "Handle Cut" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV16_Screen_ScreenSideAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV16_Screen_ScreenSideAnswer, RuleSections.Unknown, "Screen", "Screen Side")) = "Left" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV18_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV18_Screen_LumaScreenConfigurationAnswer, RuleSections.Unknown, "Screen", "Luma Screen Configuration")) = "Interior Track" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Unknown, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.Unknown, "Hardware", "Cut Panel Handle")) = "Handle Cut" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV17_Screen_LumaPanelSetupAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV17_Screen_LumaPanelSetupAnswer, RuleSections.Unknown, "Screen", "Luma Panel Setup")) = "Left" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV18_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV18_Screen_LumaScreenConfigurationAnswer, RuleSections.Unknown, "Screen", "Luma Screen Configuration")) = "Interior Track" Then
            rc = Me.GetWindowPartIDValue_Case501_R84371(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        'new rule
        oRule.SetMainProperties(84374, 0, 0, 0, 0, 0)
        ' The Not covers only the first comparison, so the test reads as "handle is not cut, or it
        ' is cut with Screen Side Right, or it is cut with Luma Panel Setup Right". Example: any
        ' Cut Panel Handle answer other than "Handle Cut" passes. "Handle Cut" with both side
        ' answers "Left" fails, so rc keeps whatever the branch above produced.
        If Not (Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.Unknown, "Hardware", "Cut Panel Handle")) = "Handle Cut") OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.Unknown, "Hardware", "Cut Panel Handle")) = "Handle Cut" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV16_Screen_ScreenSideAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV16_Screen_ScreenSideAnswer, RuleSections.Unknown, "Screen", "Screen Side")) = "Right" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.Unknown, "Hardware", "Cut Panel Handle")) = "Handle Cut" AndAlso Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV17_Screen_LumaPanelSetupAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV17_Screen_LumaPanelSetupAnswer, RuleSections.Unknown, "Screen", "Luma Panel Setup")) = "Right" Then
            ' This branch is tested after the one above and receives its rc. When both conditions
            ' hold, this stage works on the value the first branch already changed.
            rc = Me.GetWindowPartIDValue_Case501_R84374(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' If neither condition holds, the caller still gets any series-18 prefix set above, or
        ' else its own rc back unchanged.
        Return rc
    End Function
    ''' <summary>
    ''' Splits on two custom conditions computed from oAttributes. The two are tested separately, so
    ''' both branches can run in turn, with the second seeing the first one's result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R84371(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' The NotSet flag gates the CustomCondition call. Once the result is stored on winProps
        ' and the flag cleared, later checks read the stored value instead of calling
        ' CustomCondition again while the flag stays False.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            winProps.CF_DoesAssemblyNameContainExteriorRow = Me.CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
        End If
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            ' Runs only when the exterior-row condition was true, and its returned rc is what the
            ' interior check below builds on.
            rc = Me.GetWindowPartIDValue_Case501_R84456(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Uses the same compute-once pattern as above, with its own flag and stored result, so the
        ' two conditions never share a cached value.
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            winProps.CF_DoesAssemblyNameContainInteriorRow = Me.CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
        End If
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            rc = Me.GetWindowPartIDValue_Case501_R84457(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Chooses a sub-stage by the Paint answer. The two value sets do not overlap, so at most one
    ''' of the two branches runs for a given answer. An answer outside both sets leaves rc
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R84456(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(87534, 0, 0, 0, 0, 0)
        ' "Unanswered" is grouped with "No" and "Interior", so a window with no paint answer goes
        ' down the same path as an unpainted one.
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "No" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Unanswered" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Interior" Then
            rc = Me.GetWindowPartIDValue_Case501_R87534(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        'new rule
        oRule.SetMainProperties(87539, 0, 0, 0, 0, 0)
        ' Only these three exterior or painted answers reach the door-type split in R87539.
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Exterior" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Unknown, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = Me.GetWindowPartIDValue_Case501_R87539(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Appends a two-letter colour code to rc based on the exterior aluminium base colour. Each
    ''' test compares the same answer to a different literal, so at most one code is appended.
    ''' Example: rc "L---" with "White (K-1285)" becomes "L---WC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R87534(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim tmpString As String = System.String.Empty
        ' Unlike the branching stages, these rules set 501 as the fourth main property before
        ' their test.
        oRule.SetMainProperties(87535, 0, 0, 501, 0, 0)
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
            tmpString = "WC"
            ' The code is appended to rc, so earlier prefixes are kept. The history entry below
            ' then logs the full combined rc along with the two-letter code, as an Update.
            rc = rc & tmpString
            Me.AddHistoryLogEntryStandardValueRule(87535, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Update, NonCS_BillOfMaterials.BomHistoryTargets.Value, "WC")
        End If
        'new rule
        oRule.SetMainProperties(87536, 0, 0, 501, 0, 0)
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            tmpString = "BC"
            rc = rc & tmpString
            Me.AddHistoryLogEntryStandardValueRule(87536, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Update, NonCS_BillOfMaterials.BomHistoryTargets.Value, "BC")
        End If
        'new rule
        oRule.SetMainProperties(87537, 0, 0, 501, 0, 0)
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
            tmpString = "KC"
            rc = rc & tmpString
            Me.AddHistoryLogEntryStandardValueRule(87537, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Update, NonCS_BillOfMaterials.BomHistoryTargets.Value, "KC")
        End If
        'new rule
        oRule.SetMainProperties(87538, 0, 0, 501, 0, 0)
        ' If the colour matches none of the four literals, no code is appended and rc returns
        ' exactly as it came in.
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Unknown, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            tmpString = "AC"
            rc = rc & tmpString
            Me.AddHistoryLogEntryStandardValueRule(87538, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Update, NonCS_BillOfMaterials.BomHistoryTargets.Value, "AC")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Hands off by door type to one of two deeper stages. Because both tests compare the same
    ''' answer, at most one runs, and any other door answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R87539(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'new rule
        oRule.SetMainProperties(87576, 0, 0, 0, 0, 0)
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Unknown, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
            rc = Me.GetWindowPartIDValue_Case501_R87576(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        'new rule
        oRule.SetMainProperties(87577, 0, 0, 0, 0, 0)
        ' Each rule number is set just before its own test, so the second test and child call run
        ' under 87577, not under the 87576 set above.
        If Me.CSRuleVariableValue(oRule, New  _
            RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.AttributeRuleType, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Unknown, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
            rc = Me.GetWindowPartIDValue_Case501_R87577(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

End Class
