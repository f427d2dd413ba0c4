' Works out parts-list values for individual assembly instructions of a window's bill of materials
' and returns each as a string. Every function receives the source window, assembly ID and
' instruction ID and builds a BOMRule from the window's parent wrapping and grille app. It then
' produces its value in one of three ways: a fixed literal, a copy of another instruction of the
' current assembly, or a choice driven by window dimensions and question answers. Each assignment
' is written to the BOM history together with a rule number, so the history shows which rule set
' the final value. The result starts as String.Empty and later assignments overwrite earlier ones,
' so the last rule that matches decides the returned value.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Partial Overrides"

#Region "Get Window Instruction Value"

    ''' <summary>
    ''' Returns the Unit Number instruction value of the current assembly unchanged; the result is
    ''' whatever GetOtherAssemblyInstructionValue yields for that pair of names, logged under rule
    ''' 5439.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case50(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Description: BOM Rule to retrieve the Unit Number from the Save/Cancel Assembly of Current Window
        Dim wndwParent As AWindow = SourceWindow
        ' Wrapping and grille app are read straight from the window, so SourceWindow must not be
        ' Nothing or these property reads throw NullReferenceException before any rule runs.
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        ' The rule object carries the window, wrapping and grille app context that rule-variable
        ' evaluations need; Case51 later sets its main properties before each conditional check.
        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        ' Result defaults to String.Empty, which is what callers receive when no assigning branch
        ' runs.
        Dim result As String = String.Empty
        ' Binds the window and assembly ID so lookup routines resolve names like "Current
        ' Assembly" against this window.
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The condition is the constant True, so the lookup and its history entry always run.
        If True Then
            strTempValue = GetOtherAssemblyInstructionValue(objAttributes, "Current Assembly", "Unit Number")
            result = strTempValue
            ' Logged as a virtual-function rule that records the routine name and its argument
            ' array rather than a literal, so the history shows where the copied value came from.
            AddHistoryLogEntryVirtualFunctionRule(5439, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Unit Number"})
        End If
        Return result
    End Function
    ''' <summary>
    ''' Starts with the panel width and then overrides it with a standard slab size when the slab
    ''' was cut to order with a negative call width. Example: a non-slider with call width -1, panel
    ''' width 20 and door answer "Cut Slab" first gets the panel width, then "35.75", and keeps it
    ''' because 20 fails both later tests against 13.875.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case51(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Description: BOM Rule to see if CutSlab has been made to order for either the door panel or sidelite panel.
        ' If it was, and the Call Width is negative, and the Panel Width is greater than 13 7/8", cut the standard 35.75 part.
        ' If the Call Width is negative and the Panel Width is less than or equal to 13 7/8", cut the 13 7/8" part.

        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        ' Window info supplies product type, call width, panel width and the question-variable
        ' handles used by the conditions below.
        Dim wi As New WindowInfo_WNAIV51(wndwParent)
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The panel width is the fallback result and is returned unchanged when neither
            ' cut-slab rule nor the narrow-panel rule matches.
            strTempValue = GetWindowDimensionValue(objAttributes, "Panel Width")
            result = strTempValue
            AddHistoryLogEntryVirtualFunctionRule(5440, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Dimension Value (Window)", New String() {"Panel Width"})
        End If


        'if door panel was cut to order, set part number = 35.75

        objBOMRule.SetMainProperties(59021, 0, 51, 0, 0, 0)
        ' Non-sliders test the door panel answer and sliders test the sidelite answer; the product
        ' type comparison makes the two sides mutually exclusive. AndAlso short-circuits, so
        ' CSRuleVariableValue is called only when type, call width and width checks already pass.
        ' A width of exactly 13.875 (13 7/8) fails this test and falls to the next rule.
        If (wi.iPType <> ProductTypes.ipSlider AndAlso wi.DV1_CallWidthValue < 0 AndAlso wi.DV2_PanelWidthValue > 13.875F AndAlso _
                CSRuleVariableValue(objBOMRule, New RuleVariable("QV4_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Qvar, wi.QV4_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.DoorPanel, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab") OrElse _
            (wi.iPType = ProductTypes.ipSlider AndAlso wi.DV1_CallWidthValue < 0 AndAlso wi.DV2_PanelWidthValue > 13.875F AndAlso _
                CSRuleVariableValue(objBOMRule, New RuleVariable("QV6_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.Qvar, wi.QV6_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab") Then
            strTempValue = "35.75"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(59021, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "35.75")
        End If
        ' Re-targets the same rule object to rule 59023 so the following variable evaluation is
        ' attributed to that rule rather than 59021.
        objBOMRule.SetMainProperties(59023, 0, 51, 0, 0, 0)
        ' Mirror of the previous test with the width bound reversed (<= 13.875), so for any given
        ' window at most one of the two cut-slab rules can match.
        If (wi.iPType <> ProductTypes.ipSlider AndAlso wi.DV1_CallWidthValue < 0 AndAlso wi.DV2_PanelWidthValue <= 13.875F AndAlso _
                CSRuleVariableValue(objBOMRule, New RuleVariable("QV4_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Qvar, wi.QV4_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.DoorPanel, "Door Panel", "Custom Slab Made To Order")) = "Cut Slab") OrElse _
            (wi.iPType = ProductTypes.ipSlider AndAlso wi.DV1_CallWidthValue < 0 AndAlso wi.DV2_PanelWidthValue <= 13.875F AndAlso _
                CSRuleVariableValue(objBOMRule, New RuleVariable("QV6_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.Qvar, wi.QV6_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Cut Slab") Then
            strTempValue = "13.875"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(59023, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "13.875")
        End If

        ' Runs unconditionally after the cut-slab rules, so any panel width of 13.875 or less
        ' returns "13.875" regardless of call width or slab answer. Example: panel width 12 with
        ' call width 5 skips both cut-slab rules and still ends as "13.875", logged under rule
        ' 59020.
        If wi.DV2_PanelWidthValue <= 13.875F Then
            strTempValue = "13.875"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(59020, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "13.875")
        End If
        ' Returned value is "35.75", "13.875" or the raw panel width string, depending on which of
        ' the rules above fired last.
        Return result
    End Function
    ''' <summary>
    ''' Copies the Slab Height instruction value of the current assembly, logged under rule 5441.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case52(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Description: BOM Rule to retrieve the Slab Height from the Save/Cancel Assembly of Current Window
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The assembly and instruction names are matched as literal strings; renaming the
            ' target instruction would change what this lookup returns.
            strTempValue = GetOtherAssemblyInstructionValue(objAttributes, "Current Assembly", "Slab Height")
            result = strTempValue
            AddHistoryLogEntryVirtualFunctionRule(5441, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slab Height"})
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns the fixed value "1.75", logged as a standard-value rule 5442.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case53(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            ' The value is returned as text, not a number, so callers receive exactly "1.75" with
            ' no formatting applied.
            strTempValue = "1.75"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5442, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "1.75")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns the fixed text "2", logged under rule 5443.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case54(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            strTempValue = "2"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5443, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "2")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns the fixed text "0", logged under rule 5444.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case55(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            strTempValue = "0"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5444, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "0")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns the literal token "[LIWorkOrderNumber]", brackets included, logged under rule
    ''' 10608.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case355(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            ' No substitution happens here; the bracketed text is passed back exactly as written
            ' for whatever consumes the parts-list value.
            strTempValue = "[LIWorkOrderNumber]"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(10608, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "[LIWorkOrderNumber]")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns "[LIWorkOrderNumber]" only when the glass moulding is shaped; otherwise the result
    ''' stays String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case383(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Description:  Subroutine to populate the glass moulding part
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        ' Window info is created fresh on every call, so its cached condition flags start from
        ' whatever its constructor sets.
        Dim wi As New WindowInfo_WNAIV383(wndwParent)
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The not-set flag guards the custom condition so it is evaluated once and its outcome
        ' stored on the window info; clearing the flag afterwards stops later reads from
        ' evaluating it again.
        If wi.CFNotSet_IsGlassMouldingShaped Then
            wi.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomBOMValueConditionParam(objAttributes))
            wi.CFNotSet_IsGlassMouldingShaped = False
        End If
        ' Only this branch assigns the result, so an unshaped moulding yields String.Empty and
        ' writes no history entry.
        If wi.CF_IsGlassMouldingShaped Then
            strTempValue = "[LIWorkOrderNumber]"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(10638, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "[LIWorkOrderNumber]")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns the literal "[LIWorkOrderNumber]", logged under rule 5451.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case62(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            strTempValue = "[LIWorkOrderNumber]"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5451, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "[LIWorkOrderNumber]")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns "00"; as a string this differs from the "0" that Case55 and Case79 return.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case69(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            ' The two-character value is kept as text, so any leading zero survives because no
            ' numeric conversion takes place.
            strTempValue = "00"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5465, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "00")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns the fixed text "3", logged under rule 5459.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case70(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            strTempValue = "3"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5459, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "3")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns a single space rather than String.Empty, so callers see a non-empty but blank
    ''' value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case71(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            ' The space is logged as the standard value too, making the history entry match the
            ' returned text exactly.
            strTempValue = " "
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5466, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, " ")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Copies the Bore Backset instruction value of the current assembly, logged under rule 5467.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case72(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            strTempValue = GetOtherAssemblyInstructionValue(objAttributes, "Current Assembly", "Bore Backset")
            result = strTempValue
            AddHistoryLogEntryVirtualFunctionRule(5467, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Backset"})
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the current assembly's Bore Height instruction value unchanged, logged under rule
    ''' 5468.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case73(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Description: BOM Rule to retrieve the Bore Height from the Save/Cancel Assembly of Current Window
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            strTempValue = GetOtherAssemblyInstructionValue(objAttributes, "Current Assembly", "Bore Height")
            result = strTempValue
            AddHistoryLogEntryVirtualFunctionRule(5468, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Height"})
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the current assembly's Lock Bore instruction value unchanged, logged under rule
    ''' 5460.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case74(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Description: BOM Rule to Populate the Lock Bore Part
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            strTempValue = GetOtherAssemblyInstructionValue(objAttributes, "Current Assembly", "Lock Bore")
            result = strTempValue
            AddHistoryLogEntryVirtualFunctionRule(5460, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Lock Bore"})
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns a single space, logged under rule 5461, matching the behaviour of Case71.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case75(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            ' A space, not String.Empty, so the value counts as set even though it prints blank.
            strTempValue = " "
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5461, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, " ")
        End If
        Return result
    End Function
    ''' <summary>
    ''' Performs the same Bore Backset lookup as Case72, but the history entry carries rule 58542,
    ''' which keeps the two instructions apart in the history.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case77(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            strTempValue = GetOtherAssemblyInstructionValue(objAttributes, "Current Assembly", "Bore Backset")
            result = strTempValue
            ' The rule number is the only thing that distinguishes this entry from the one Case72
            ' writes.
            AddHistoryLogEntryVirtualFunctionRule(58542, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Backset"})
        End If
        Return result
    End Function
    ''' <summary>
    ''' Performs the same Bore Height lookup as Case73 but logs it under rule 5464, so the two
    ''' instructions stay distinguishable in history.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case78(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty
        Dim objAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            strTempValue = GetOtherAssemblyInstructionValue(objAttributes, "Current Assembly", "Bore Height")
            result = strTempValue
            AddHistoryLogEntryVirtualFunctionRule(5464, result, AssemblyID, InstructionID, -1, -1,  _
                                        BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, _
                                        "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Height"})
        End If
        Return result
    End Function
    ''' <summary>
    ''' Always returns the fixed text "0", logged under rule 5470.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case79(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim wndwParent As AWindow = SourceWindow
        Dim objWrapping As MIREVELWrapping = Nothing
        Dim objGrilleapp As AGrilleApp = Nothing
        objWrapping = wndwParent.ParentWrapping
        objGrilleapp = wndwParent.Grilleapp

        Dim objBOMRule As New BOMRule
        with objBOMRule
            .Window = wndwParent
            .Wrapping = objWrapping
            .GrilleApp = objGrilleapp
        End With
        Dim strTempValue As String = String.Empty
        Dim result As String = String.Empty

        If True Then
            strTempValue = "0"
            result = strTempValue
            AddHistoryLogEntryStandardValueRule(5470, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, BomHistoryTargets.PartsListValue, "0")
        End If
        ' The constant branch always assigns, so this function never returns String.Empty.
        Return result
    End Function

#End Region
   
#End Region

End Class
