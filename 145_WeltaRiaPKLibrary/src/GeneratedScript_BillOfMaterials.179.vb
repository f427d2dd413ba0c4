' Supplies two window bill-of-materials instruction values. The first picks a Noble panel moulding
' height from the current assembly according to the assembly ID. The second resolves a moulding
' material code that starts as PVC and may be replaced based on the glass moulding order answer.
' Each value assignment is paired with a history log entry carrying a rule number, so the log
' records which rule produced the returned text.
Imports WeltaRia
Imports ZALDETIA.Renderer
Imports WeltaRia.ParadigmPlusUtility
Imports PolygonSketcher
Imports PolygonSketcher.DVSketcherDLL.Geometry
Imports PK30.V1.Shape
Imports ZALDETIA.PK30.V1.Shape
Imports ZALDETIA.PK80.V1.IO
Imports System.Drawing
Imports WeltaRia.AWindow
Imports WeltaRia.ParadigmPlusStandardValues
Imports WeltaRia.PK80.V1.Rules
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window BOM Method Helpers"
    ''' <summary>
    ''' Returns the incoming rc unchanged unless AssemblyID is one of the four Noble panel
    ''' assemblies. The IDs are distinct, so at most one branch runs. Example: AssemblyID 71 reads
    ''' the current assembly's panel #2 moulding height and returns it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case573_R72629(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rt As String = String.Empty


        If AssemblyID = 55 Then
            rt = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Moulding Height")
            ' rc receives the looked-up value so that the log entry below records the value being
            ' returned.
            rc = rt
            AddHistoryLogEntryVirtualFunctionRule(49249, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.VirtualFunctionCall, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Moulding Height")
        End If


        If AssemblyID = 71 Then
            rt = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Moulding Height")
            rc = rt
            AddHistoryLogEntryVirtualFunctionRule(49254, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.VirtualFunctionCall, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #2 Moulding Height")
        End If


        If AssemblyID = 111 Then
            rt = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Moulding Height")
            rc = rt
            AddHistoryLogEntryVirtualFunctionRule(49259, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.VirtualFunctionCall, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #3 Moulding Height")
        End If


        If AssemblyID = 116 Then
            rt = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #4 Moulding Height")
            rc = rt
            AddHistoryLogEntryVirtualFunctionRule(49264, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.VirtualFunctionCall, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #4 Moulding Height")
        End If


        ' rc is ByVal, so reassigning it changes only this return value and not the caller's
        ' variable.
        Return rc


    End Function

    ''' <summary>
    ''' Builds a rule context from the window, its parent wrapping and its grille app, then applies
    ''' three rules in order. A later rule that matches overwrites rc, so the last match wins.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1057(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rc As String = String.Empty
        Dim oRule As BOMRule
        Dim Wrapping As MIREVELWrapping
        Wrapping = Nothing
        Dim App As AGrilleApp
        App = Nothing

        Wrapping = SourceWindow.ParentWrapping
        App = SourceWindow.Grilleapp
        oRule = Nothing
        oRule = New BOMRule
        oRule.Window = SourceWindow
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = App

        Dim Shared_WindLab As String = String.Empty
        With New WindowInfo_WNAIV1057(SourceWindow)


            ' This default branch always runs, so rc stays PVC when neither moulding answer below
            ' matches.
            If True Then
                Shared_WindLab = "PVC"
                rc = Shared_WindLab
                AddHistoryLogEntryStandardValueRule(81185, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValueLookup, BomHistoryTargets.Instruction, "PVC")
            End If


            ' Sets rule number 81186 on oRule before the variable lookup, which ties that
            ' evaluation to this rule; it is set to 81187 before the next test.
            oRule.SetMainProperties(81186, 0, 1057, 0, 0, 0)
            ' Non-Tea products test the door panel glass moulding answer, while Tea products test
            ' the sidelite answer instead, so a sidelite answer is ignored for other product
            ' types. Example: a Tea product whose sidelite answer is Contemporary PVC yields
            ' PVC-M.
            If (.iPType <> ProductTypes.Tea AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OrderAnswerValue, .QV2_DoorPanel_GlassMouldingAnswer, RuleSections.Null, "Door Panel", "Glass Moulding")) = "Contemporary PVC") OrElse (.iPType = ProductTypes.Tea AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OrderAnswerValue, .QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Null, "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary PVC") Then

                Shared_WindLab = "PVC-M"
                rc = Shared_WindLab
                AddHistoryLogEntryStandardValueRule(81186, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValueLookup, BomHistoryTargets.Instruction, "PVC-M")

            End If

            oRule.SetMainProperties(81187, 0, 1057, 0, 0, 0)
            ' Uses the same product-type split as above for the woodgrain answer. One answer
            ' cannot equal both strings, so at most one override runs. Example: a non-Tea product
            ' with the door answer Stainable Woodgrain Glass Moulding yields PVC-W.
            If (.iPType <> ProductTypes.Tea AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.OrderAnswerValue, .QV2_DoorPanel_GlassMouldingAnswer, RuleSections.Null, "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding") OrElse (.iPType = ProductTypes.Tea AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.OrderAnswerValue, .QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Null, "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding") Then

                Shared_WindLab = "PVC-W"
                rc = Shared_WindLab
                AddHistoryLogEntryStandardValueRule(81187, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.StandardValueLookup, BomHistoryTargets.Instruction, "PVC-W")

            End If

        End With


        Return rc
    End Function


#End Region 'Window BOM Method Helpers

End Class
