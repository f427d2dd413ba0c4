' Supplies string values for a window's bill of materials, one private function per instruction
' case, each taking the source window, an assembly ID and an instruction ID. Most cases build a
' BOMLookupRoutineAttributes from the window and assembly and read one question answer or
' dimension through inherited helpers. Other cases return a fixed label, or choose between labels
' by testing rule-variable answers. Each time a case sets its return value, it writes a history
' log entry with a rule number and the inputs it used, so any result can be traced to the rule
' that produced it. A case whose conditions all fail returns String.Empty and logs nothing.
Partial Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the current text answer to the "Exterior Frame Stopper Color Match Description"
    ''' question in the "Color / Finish" section, logged under rule 82831. The helper's result is
    ''' passed through unchanged, including an empty string when the question has no text answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1081(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        ' ParentWrapping and Grilleapp are read directly from the window, so SourceWindow must not
        ' be Nothing here or the call fails before any lookup happens.
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        ' The lookup pairs the window with AssemblyID, and the question helpers read answers
        ' through this object rather than from SourceWindow directly.
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Exterior Frame Stopper Color Match Description")
            returnString = strValue
            ' The log entry records rule 82831, the value returned, both IDs, and the section and
            ' question names as a string array, so the history names exactly which question
            ' supplied the value.
            Me.AddHistoryLogEntryVirtualFunctionRule(82831, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Exterior Frame Stopper Color Match Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Same shape as the case above, but reads "Interior Color Match Description" and logs rule
    ''' 82798. Rule numbers do not follow case numbers: case 1066 logs 82798 while case 1075 logs
    ''' 82810.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1066(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Interior Color Match Description")
            returnString = strValue
            ' The section and question strings here must match those in the lookup call. If only
            ' one is edited, the history will name a different question from the one actually
            ' read.
            Me.AddHistoryLogEntryVirtualFunctionRule(82798, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Interior Color Match Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Reads the "Interior Frame Color Match Description" answer from "Color / Finish" and logs it
    ''' under rule 82810.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1075(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            ' The section name comes first and the question name second, in the same order as the
            ' array passed to the log call below.
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Interior Frame Color Match Description")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82810, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Interior Frame Color Match Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Reads the "Interior Glass Moulding Color Match Description" answer and logs rule 82811. The
    ''' result is whatever string the window currently holds for that question.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1073(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Interior Glass Moulding Color Match Description")
            returnString = strValue
            ' The last argument repeats the lookup's inputs, so changing the question here without
            ' changing it above would make the log disagree with the value.
            Me.AddHistoryLogEntryVirtualFunctionRule(82811, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Interior Glass Moulding Color Match Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Reads the "Interior Kick Panel Color Match Description" answer and logs rule 82816.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1080(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        ' AssemblyID flows into the lookup, so the same window can give different answers
        ' depending on the assembly being evaluated.
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Interior Kick Panel Color Match Description")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82816, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Interior Kick Panel Color Match Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Reads the "Interior Post Color Match Description" answer and logs rule 82815.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1078(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Interior Post Color Match Description")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82815, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Interior Post Color Match Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Reads the "Interior Slab Color Match Description" answer and logs rule 82814.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1076(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Interior Slab Color Match Description")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82814, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Interior Slab Color Match Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Reads "Screen Color Description" from the same section. Unlike most neighbouring cases this
    ''' question is not a "Color Match" one. It logs rule 82812.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1070(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Screen Color Description")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82812, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Screen Color Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Reads "Security Bar Color Description" from "Color / Finish" and logs rule 82813.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1071(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            strValue = GetWindowQuestionCurrentStringValue(lookup, "Color / Finish", "Security Bar Color Description")
            returnString = strValue
            ' The description label passed to the log is the same string for every question-string
            ' case; only the rule number and the question array tell the entries apart.
            Me.AddHistoryLogEntryVirtualFunctionRule(82813, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Color / Finish", "Security Bar Color Description"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Returns the backend name of the current answer to the "Commodity Door" question in the "Unit
    ''' Type" section, logged under rule 72340.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case933(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If (True) Then
            ' This uses the backend-name helper instead of the string-value helper used by the
            ' color cases, so the result is the answer's backend name. The log label says so too.
            strValue = GetWindowQuestionCurrentAnswerBackendName(lookup, "Unit Type", "Commodity Door")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(72340, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Question Current Answer Backend Name (Window)", New String() {"Unit Type", "Commodity Door"})
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Returns the fixed label "CUSTOM HEIGHT" whatever the window. No question or dimension is
    ''' read, but the window's wrapping and grille are still read, so SourceWindow must not be
    ''' Nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case734(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim returnString As String = String.Empty

        Dim trueWindow As WeltaRia.AWindow = SourceWindow
        Dim trueWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim trueGrille As WeltaRia.AGrilleApp = Nothing
        trueWrap = trueWindow.ParentWrapping
        trueGrille = trueWindow.Grilleapp

        Dim r As BOMRule

        r = New BOMRule
        r.Window = trueWindow
        r.Wrapping = trueWrap
        r.GrilleApp = trueGrille

        Dim message As String = String.Empty

        If True Then
            message = "CUSTOM HEIGHT"

            returnString = message

            ' The standard-value log call takes the literal value as its last argument, where the
            ' virtual-function log calls pass a section and question array. Rule 66289 is logged
            ' here.
            AddHistoryLogEntryStandardValueRule(66289, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "CUSTOM HEIGHT")
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Returns the fixed label "CUSTOM WIDTH", logged under rule 66290. This is the counterpart of
    ''' the "CUSTOM HEIGHT" case.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case733(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim returnString As String = String.Empty

        Dim trueWindow As WeltaRia.AWindow = SourceWindow
        Dim trueWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim trueGrille As WeltaRia.AGrilleApp = Nothing
        trueWrap = trueWindow.ParentWrapping
        trueGrille = trueWindow.Grilleapp

        Dim r As BOMRule

        r = New BOMRule
        r.Window = trueWindow
        r.Wrapping = trueWrap
        r.GrilleApp = trueGrille

        Dim message As String = String.Empty

        If True Then
            message = "CUSTOM WIDTH"

            returnString = message

            ' The logged literal must stay equal to the message above, or the history will show a
            ' value different from the one returned.
            AddHistoryLogEntryStandardValueRule(66290, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "CUSTOM WIDTH")
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Returns a window dimension chosen by assembly: "Frame Height" for assemblies 15 and 16, and
    ''' "Call Width" for assemblies 13 and 14.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case15(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Local Variables
        Dim returnString As String = String.Empty
        Dim ThisWindow As WeltaRia.AWindow = SourceWindow
        Dim wrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grille As WeltaRia.AGrilleApp = Nothing
        Dim r As NonCS_BillOfMaterials.BOMRule
        wrap = ThisWindow.ParentWrapping
        grille = ThisWindow.Grilleapp
        r = New NonCS_BillOfMaterials.BOMRule()
        r.Window = ThisWindow
        r.Wrapping = wrap
        r.GrilleApp = grille

        ' VARIABLES
        Dim strValue As System.String = String.Empty
        Dim lookup As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The two ID sets do not overlap, so at most one branch sets returnString. For example,
        ' AssemblyID 16 passes here and fails the next test, returning the frame height under rule
        ' 28436.
        If (AssemblyID = 15 OrElse AssemblyID = 16) Then
            ' The dimension comes back already as a string and is returned without conversion.
            strValue = GetWindowDimensionValue(lookup, "Frame Height")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(28436, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Dimension Value (Window)", New String() {"Frame Height"})
        End If
        ' AssemblyID 14 fails the first test and passes this one, so the call width is returned
        ' and logged under rule 28741.
        If (AssemblyID = 13 OrElse AssemblyID = 14) Then
            strValue = GetWindowDimensionValue(lookup, "Call Width")
            returnString = strValue
            Me.AddHistoryLogEntryVirtualFunctionRule(28741, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Dimension Value (Window)", New String() {"Call Width"})
        End If

        ' Any other AssemblyID, for example 17, fails both tests and returns String.Empty with no
        ' history entry.
        Return returnString
    End Function

    ''' <summary>
    ''' Returns "CUSTOM" or "STANDARD" depending on the custom glass cut-out location answer, which
    ''' is taken from the sidelite panel for TimberColonialFlat units and from the door panel
    ''' otherwise. If neither answer matches, it returns String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case655(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim returnString As String = String.Empty

        Dim trueWindow As WeltaRia.AWindow = SourceWindow
        Dim trueWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim trueGrille As WeltaRia.AGrilleApp = Nothing
        trueWrap = trueWindow.ParentWrapping
        trueGrille = trueWindow.Grilleapp

        Dim sv As WindowInfo_WNAIV655
        Dim r As BOMRule

        r = New BOMRule
        r.Window = trueWindow
        r.Wrapping = trueWrap
        r.GrilleApp = trueGrille

        Dim message As String = String.Empty

        ' WindowInfo_WNAIV655 is built once from the window. It supplies the product type and both
        ' panel answers that the two tests below read.
        sv = New WindowInfo_WNAIV655(trueWindow)

        ' The rule is stamped with 55722 and the case number before it is handed to
        ' CSRuleVariableValue, so this evaluation and its log entry carry the same rule ID.
        r.SetMainProperties(55722, 0, 655, 0, 0, 0)
        ' The test splits on iPType, so only one half of the OrElse can hold. For example, a unit
        ' that is not TimberColonialFlat, whose door answer is "Custom Glass Cut-Out Location",
        ' gives "CUSTOM". A TimberColonialFlat unit is judged only by its sidelite answer.
        If (sv.iPType <> ProductTypes.TimberColonialFlat AndAlso CSRuleVariableValue(r, New RuleVariable("QV2_DoorPanel_CustomGlassCutOutLocationAnswer", RuleVariableTypes.Answer, sv.QV2_DoorPanel_CustomGlassCutOutLocationAnswer, RuleSections.window, "Door Panel", "Custom Glass Cut-Out Location")) = "Custom Glass Cut-Out Location") OrElse (sv.iPType = ProductTypes.TimberColonialFlat AndAlso CSRuleVariableValue(r, New RuleVariable("QV4_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer", RuleVariableTypes.Answer, sv.QV4_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer, RuleSections.window, "Sidelite Panel", "Sidelite Custom Glass Cut-Out Location")) = "Custom Glass Cut-Out Location") Then
            message = "CUSTOM"

            returnString = message

            AddHistoryLogEntryStandardValueRule(55722, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "CUSTOM")
        End If

        ' The rule is re-stamped with 55724 before the second evaluation, so that test is
        ' attributed to the STANDARD rule rather than reusing 55722.
        r.SetMainProperties(55724, 0, 655, 0, 0, 0)
        ' Same product-type split, but matches the answer "No" to give "STANDARD". Both tests
        ' always run in order. An answer that is neither string, such as a third option, leaves
        ' returnString empty and writes no log entry.
        If (sv.iPType <> ProductTypes.TimberColonialFlat AndAlso CSRuleVariableValue(r, New RuleVariable("QV2_DoorPanel_CustomGlassCutOutLocationAnswer", RuleVariableTypes.Answer, sv.QV2_DoorPanel_CustomGlassCutOutLocationAnswer, RuleSections.window, "Door Panel", "Custom Glass Cut-Out Location")) = "No") OrElse (sv.iPType = ProductTypes.TimberColonialFlat AndAlso CSRuleVariableValue(r, New RuleVariable("QV4_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer", RuleVariableTypes.Answer, sv.QV4_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer, RuleSections.window, "Sidelite Panel", "Sidelite Custom Glass Cut-Out Location")) = "No") Then
            message = "STANDARD"

            returnString = message

            AddHistoryLogEntryStandardValueRule(55724, returnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Action, NonCS_BillOfMaterials.BomHistoryTargets.Value, "STANDARD")
        End If

        ' The result is "CUSTOM", "STANDARD" or String.Empty. If both tests matched, "STANDARD"
        ' would be returned, because it is assigned last.
        Return returnString
    End Function

End Class
