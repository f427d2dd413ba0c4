' Computes bill-of-materials quantity values for single window parts, with one private function
' per numbered case, each returning its quantity as a string. Every function follows the same
' path. It puts the window, its parent wrapping and its grille app into a BOMRule, then evaluates
' one or more rules in a fixed order. Each rule that passes overwrites or scales ReturnValue and
' records the change in a history log entry keyed by its rule number. Most cases have one
' unconditional rule that yields "1". Cases 571, 555 and 556 test questionnaire answers read
' through a WindowInfo_WNPV object and CSRuleVariableValue, and case 567 reads a float answer;
' since later rules act on the result of earlier ones, block order fixes the final value.
Imports WeltaRia.DAL
Imports WeltaRia.ProductTypes
Imports WeltaRia.WindowTypes
Imports WeltaRia.CommandGroups
Imports WeltaRia.AnswerGroups
Imports WeltaRia.Extrusions

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Get_Single_Value For Window - Case 571"

    ''' <summary>
    ''' Returns "2" when the window's base product type is left_window and the Operating Panel
    ''' (Exterior View) answer is "Left &amp; Right Operating Panels". Returns "1" when the base
    ''' type is left_window and the answer names the left or the right panel alone. Otherwise it
    ''' returns an empty string, including for every other base type. The two rules test different
    ''' answer strings, so at most one passes and the second can never replace the first's value.
    ''' </summary>
    Private Function GetWindowPartValue_Case571(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        ' Declared as Nothing and filled from the window a few lines below; together with the
        ' grille app it gives the rule evaluation the window's surrounding context.
        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        ' Per-call rule context handed to every CSRuleVariableValue call in this function; it is
        ' created fresh here, so no state carries over between cases or calls.
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ' ParentWrapping is read directly from the window, so SourceWindow must not be Nothing; a
        ' null window raises a NullReferenceException on this line before any rule runs.
        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        ' The three context references must be copied in before SetMainProperties and the rule
        ' lookups below use RuleInfo.
        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean
        ' Wraps the window to expose the values this case tests: iBasePType and the QV2_ Operating
        ' Panel answer used by both rules.
        Dim itm As New WindowInfo_WNPV571(ActiveWindow)


        ' Tags RuleInfo ahead of the lookup. The first argument equals the rule number logged
        ' below on a pass, and the fourth equals this case number; the second rule repeats the
        ' call with its own number.
        RuleInfo.SetMainProperties(80324, 0, 0, 571, 0, 0)
        ' Both OrElse groups require iBasePType = left_window and differ only in the answer text
        ' compared. OrElse stops at the first true group, so for a "Right Operating Panel
        ' (Exterior View)" answer the lookup runs twice, once per group, while a "Left…" answer
        ' needs only one lookup.
        blnRulePass =
         (itm.iBasePType = left_window AndAlso
          CSRuleVariableValue(RuleInfo,
                              New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer",
                                               RuleVariableTypes.Question,
                                               itm.QV2_UnitType_OperatingPanelExteriorViewAnswer,
                                               RuleSections.NotSpecified,
                                               "Unit Type",
                                               "Operating Panel (Exterior View)")) =
             "Left Operating Panel (Exterior View)") OrElse
        (itm.iBasePType = left_window AndAlso
        CSRuleVariableValue(RuleInfo,
                            New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer",
                                             RuleVariableTypes.Question,
                                             itm.QV2_UnitType_OperatingPanelExteriorViewAnswer,
                                             RuleSections.NotSpecified,
                                             "Unit Type",
                                             "Operating Panel (Exterior View)")) =
           "Right Operating Panel (Exterior View)")

        ' A pass sets the quantity outright to "1" rather than scaling anything, since nothing has
        ' set ReturnValue yet.
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Records rule 80324 as a ValueSet on this part, passing AssemblyID and PartID with -1
            ' in the remaining id positions and "1" as the entry's value text.
            AddHistoryLogEntryStandardValueRule(80324, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        ' Re-tags the same RuleInfo with the second rule's number so the next lookup and the
        ' history entry below both carry 80324's successor, 80325.
        RuleInfo.SetMainProperties(80325, 0, 0, 571, 0, 0)
        ' Same base-type test, now against the combined answer. When this answer is given the
        ' first rule has already failed, so ReturnValue goes straight from empty to "2".
        blnRulePass =
             (itm.iBasePType = left_window AndAlso
              CSRuleVariableValue(RuleInfo,
                                  New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer",
                                                   RuleVariableTypes.Question,
                                                   itm.QV2_UnitType_OperatingPanelExteriorViewAnswer,
                                                   RuleSections.NotSpecified,
                                                   "Unit Type",
                                                   "Operating Panel (Exterior View)")) =
                 "Left & Right Operating Panels")


        If blnRulePass Then
            UnitVal = "2"
            ReturnValue = UnitVal
            ' Logged under 80325 with "2"; if the first rule passed instead, only one history
            ' entry is written for this call.
            AddHistoryLogEntryStandardValueRule(80325, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "2")
        End If


        ' An empty string, not "0", comes back when neither rule passed, for example for a
        ' non-left_window base type.
        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 572"

    ''' <summary>
    ''' Case 572 has no condition: blnRulePass is forced to True, so every call returns "1"
    ''' regardless of the window's answers and logs rule 80347.
    ''' </summary>
    Private Function GetWindowPartValue_Case572(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        ' The rule context is filled in the same way as in the conditional cases, but no rule
        ' variable is read from it here.
        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special condition
        blnRulePass = True
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Runs on every call, so each evaluation of this case adds one history entry for rule
            ' 80347 with AssemblyID and PartID.
            AddHistoryLogEntryStandardValueRule(80347, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        ' Always "1"; the empty default set earlier can't reach this return.
        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 573"

    ''' <summary>
    ''' Case 573 follows the same unconditional shape as case 572: always "1", logged under rule
    ''' 80473.
    ''' </summary>
    Private Function GetWindowPartValue_Case573(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition
        blnRulePass = True
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Only the history entry reflects the inputs; AssemblyID and PartID are recorded there
            ' but don't change the returned value.
            AddHistoryLogEntryStandardValueRule(80473, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 576"

    ''' <summary>
    ''' Case 576 is unconditional: it always returns "1" and logs rule 80479.
    ''' </summary>
    Private Function GetWindowPartValue_Case576(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition
        blnRulePass = True
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged as ValueSet for this part with "1" as the value text, as in the other
            ' fixed-quantity cases.
            AddHistoryLogEntryStandardValueRule(80479, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 561"

    ''' <summary>
    ''' Case 561 is unconditional: it returns "1" on every call and logs rule 74227.
    ''' </summary>
    Private Function GetWindowPartValue_Case561(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition here
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Rule number 74227 is the only thing distinguishing this case's history entry from
            ' its neighbours'.
            AddHistoryLogEntryStandardValueRule(74227, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 562"

    ''' <summary>
    ''' Case 562 is unconditional: it always returns "1" under rule 74228.
    ''' </summary>
    Private Function GetWindowPartValue_Case562(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition, no special
        blnRulePass = True
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' One ValueSet entry per call, even when the same window and part are evaluated
            ' repeatedly.
            AddHistoryLogEntryStandardValueRule(74228, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 563"

    ''' <summary>
    ''' Case 563 is unconditional: it always returns "1" under rule 74235.
    ''' </summary>
    Private Function GetWindowPartValue_Case563(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special condition here
        blnRulePass = True
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Same fixed-quantity logging as the cases above, keyed by 74235.
            AddHistoryLogEntryStandardValueRule(74235, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 565"

    ''' <summary>
    ''' Case 565 is unconditional: it always returns "1" under rule 74241.
    ''' </summary>
    Private Function GetWindowPartValue_Case565(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special condition here
        blnRulePass = True
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 74241; the window is only used to build RuleInfo, which this case never
            ' consults.
            AddHistoryLogEntryStandardValueRule(74241, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 566"

    ''' <summary>
    ''' Case 566 is unconditional: it always returns "1" under rule 74242.
    ''' </summary>
    Private Function GetWindowPartValue_Case566(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special condition here
        blnRulePass = True
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 74242 with "1" as the value text.
            AddHistoryLogEntryStandardValueRule(74242, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 567"

    ''' <summary>
    ''' Case 567 returns the window's "Part Quantity" answer from the "Parts" question group,
    ''' exactly as the float-value helper formats it. There is no condition and no conversion.
    ''' Whatever string the helper returns, including an empty one, is both returned and logged
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case567(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        ' No UnitVal here; the quantity comes from a lookup instead of a literal.
        Dim ReturnValue As String = String.Empty

        ' Lookup attributes built from the window and AssemblyID; they are the only input the
        ' float-question lookup receives, so RuleInfo plays no part in this case.
        Dim rai As NonCS_BillOfMaterials.BOMLookupRoutineAttributes

        Dim temp As String = String.Empty

        'User Code Goes here

        rai = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'User Code Goes here

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition
        blnRulePass = True
        If blnRulePass Then
            ' Reads the current answer of the "Part Quantity" question in the "Parts" group for
            ' this window and assembly; the result is already a string.
            temp = GetWindowQuestionCurrentFloatValue(rai, "Parts", "Part Quantity")

            ReturnValue = temp
            ' Uses the virtual-function history variant, which records the function label and the
            ' question group and name in place of a literal unit value.
            AddHistoryLogEntryVirtualFunctionRule(74399, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart,
                                   "Get Question Float Value (Window)", "Parts", "Part Quantity")
        End If


        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 558"

    ''' <summary>
    ''' Case 558 is unconditional: it always returns "1" and logs rule 73466.
    ''' </summary>
    Private Function GetWindowPartValue_Case558(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition, no special condition
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 73466 each time the case is evaluated.
            AddHistoryLogEntryStandardValueRule(73466, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 559"

    ''' <summary>
    ''' Case 559 is unconditional: it always returns "1" and logs rule 73467.
    ''' </summary>
    Private Function GetWindowPartValue_Case559(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 73467, with the same argument layout as the other fixed-quantity rules.
            AddHistoryLogEntryStandardValueRule(73467, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 557"

    ''' <summary>
    ''' Case 557 is unconditional: it always returns "1" and logs rule 73468.
    ''' </summary>
    Private Function GetWindowPartValue_Case557(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        ' Set to True with no test, so the block below always runs.
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 73468 with "1".
            AddHistoryLogEntryStandardValueRule(73468, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 374"

    ''' <summary>
    ''' Case 374 is unconditional: it always returns "1" and logs rule 74007.
    ''' </summary>
    Private Function GetWindowPartValue_Case374(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special condition
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 74007 for this part.
            AddHistoryLogEntryStandardValueRule(74007, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 375"

    ''' <summary>
    ''' Case 375 is unconditional: it always returns "1" and logs rule 74008.
    ''' </summary>
    Private Function GetWindowPartValue_Case375(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special condition
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 74008 for this part.
            AddHistoryLogEntryStandardValueRule(74008, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 560"

    ''' <summary>
    ''' Case 560 is unconditional: it always returns "1" and logs rule 74226.
    ''' </summary>
    Private Function GetWindowPartValue_Case560(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no other condition
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 74226 for this part.
            AddHistoryLogEntryStandardValueRule(74226, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 550"

    ''' <summary>
    ''' Case 550 is unconditional: it always returns "1" and logs rule 72146.
    ''' </summary>
    Private Function GetWindowPartValue_Case550(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no condition, no special condition
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 72146 for this part.
            AddHistoryLogEntryStandardValueRule(72146, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 553"

    ''' <summary>
    ''' Case 553 is unconditional: it always returns "1" and logs rule 72154.
    ''' </summary>
    Private Function GetWindowPartValue_Case553(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special conditions
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 72154 for this part.
            AddHistoryLogEntryStandardValueRule(72154, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 552"

    ''' <summary>
    ''' Case 552 is unconditional: it always returns "1" and logs rule 72155.
    ''' </summary>
    Private Function GetWindowPartValue_Case552(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        'no special conditions
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 72155 for this part.
            AddHistoryLogEntryStandardValueRule(72155, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 554"

    ''' <summary>
    ''' Case 554 is unconditional: it always returns "1" and logs rule 73081. It holds the value in
    ''' temp rather than UnitVal, with the same result.
    ''' </summary>
    Private Function GetWindowPartValue_Case554(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here


        Dim ReturnValue As String = String.Empty
        ' Takes the place of UnitVal in this case; it only carries the literal "1" into
        ' ReturnValue.
        Dim temp As String = String.Empty

        'Standard Code Starts here
        Dim blnRulePass As Boolean

        blnRulePass = True
        If blnRulePass Then
            temp = "1"
            ReturnValue = temp
            ' Logged under 73081 with "1".
            AddHistoryLogEntryStandardValueRule(73081, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 555"

    ''' <summary>
    ''' Case 555 builds its quantity in three ordered steps: set "1", replace it with "2" for
    ''' moulding on both sides, then multiply by 3 for the 3-Panel XE slab style. That gives 1, 2, 3
    ''' or 6. AssemblyID 155 switches which questions are read: sidelite questions for 155 and door
    ''' questions for any other id.
    ''' </summary>
    Private Function GetWindowPartValue_Case555(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        ' Set to "1" by the first rule before any other rule reads it, so the multiplication step
        ' always sees a value.
        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean
        ' Exposes the four answers this case may test: sidelite and door moulding installation,
        ' door slab style and sidelite style. Which ones are actually read depends on AssemblyID.
        Dim itm As New WindowInfo_WNPV555(ActiveWindow)


        ' Working values for the multiply step: fTemp1 takes the current ReturnValue and fTemp2
        ' the multiplier.
        Dim fTemp1 As Single
        Dim fTemp2 As Single

        ' Zeroed so neither holds an unset value if a parse below doesn't fill it.
        fTemp1 = 0.0F
        fTemp2 = 0.0F

        ' Base rule with no condition; it guarantees the later rules start from "1".
        blnRulePass = True

        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            ' Logged under 73219 as a ValueSet, before either conditional rule runs.
            AddHistoryLogEntryStandardValueRule(73219, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        'User Code Goes here
        'Start: Changes from Silverlight-3375
        RuleInfo.SetMainProperties(73220, 0, 0, 555, 0, 0)
        ' AssemblyID 155 selects the sidelite moulding question, and any other id selects the door
        ' moulding question. The two AssemblyID tests are opposites, so exactly one lookup runs. A
        ' "Both Sides" answer then replaces the "1" with "2".
        blnRulePass =
             (AssemblyID = 155 AndAlso
              CSRuleVariableValue(RuleInfo,
                                  New RuleVariable("QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer",
                                                   RuleVariableTypes.Question,
                                                   itm.QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer,
                                                   RuleSections.NotSpecified,
                                                   "Sidelite Panel",
                                                   "Sidelite Prestige Moulding Installation")) =
                 "Both Sides") OrElse
             (AssemblyID <> 155 AndAlso
              CSRuleVariableValue(RuleInfo,
                                  New RuleVariable("QV4_DoorPanel_PrestigeMouldingInstallationAnswer",
                                                   RuleVariableTypes.Question,
                                                   itm.QV4_DoorPanel_PrestigeMouldingInstallationAnswer,
                                                   RuleSections.NotSpecified,
                                                   "Door Panel",
                                                   "Prestige Moulding Installation")) =
                 "Both Sides")

        'End: Changes from Silverlight-3375

        If blnRulePass Then
            ' Overwrites rather than multiplies, so the earlier "1" is simply discarded.
            UnitVal = "2"
            ReturnValue = UnitVal
            ' Logged under 73220 as a ValueSet with "2", in addition to the 73219 entry already
            ' written.
            AddHistoryLogEntryStandardValueRule(73220, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "2")
        End If

        'User Code Goes here
        RuleInfo.SetMainProperties(73221, 0, 0, 555, 0, 0)
        ' Slab-style test with the same 155 split, but the branches are swapped in order: the door
        ' slab question applies to ids other than 155 and the sidelite style question to 155. Both
        ' compare against "3-Panel XE Slab".
        blnRulePass =
             (AssemblyID <> 155 AndAlso
              CSRuleVariableValue(RuleInfo,
                                  New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer",
                                                   RuleVariableTypes.Question,
                                                   itm.QV5_DoorPanel_SteelSlabStyleAnswer,
                                                   RuleSections.NotSpecified,
                                                   "Door Panel",
                                                   "Steel Slab Style")) =
                 "3-Panel XE Slab") OrElse
             (AssemblyID = 155 AndAlso
              CSRuleVariableValue(RuleInfo,
                                  New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer",
                                                   RuleVariableTypes.Question,
                                                   itm.QV6_SidelitePanel_SteelSideliteStyleAnswer,
                                                   RuleSections.NotSpecified,
                                                   "Sidelite Panel",
                                                   "Steel Sidelite Style")) =
                 "3-Panel XE Slab")

        ' This rule scales instead of setting. With both sides and the XE slab: 2 × 3 = 6. With
        ' the XE slab alone: 1 × 3 = 3. Without the slab style the value stays at 1 or 2.
        If blnRulePass Then
            ' Used as the multiplier; it is not assigned to ReturnValue unless the multiplier
            ' can't be parsed.
            UnitVal = "3"
            ' FormatAsSingle serves as the parse test on the current ReturnValue. Only when both
            ' it and the multiplier parse is the product computed from fTemp1 and fTemp2.
            If FormatAsSingle(ReturnValue, fTemp1) Then
                If FormatAsSingle(UnitVal, fTemp2) Then
                    fTemp1 = fTemp1 * fTemp2
                    ' The product is turned back into text through SingleToString, so its
                    ' formatting comes from that helper rather than a literal such as "6".
                    ReturnValue = SingleToString(fTemp1)
                Else
                    ' If the multiplier doesn't parse, the unit value replaces the result outright
                    ' instead of scaling it.
                    ReturnValue = UnitVal
                End If
            ElseIf ReturnValue.Length = 0 Then
                ' Only an empty ReturnValue becomes the m_sError text, formatted with the rule
                ' number and "multiply by". A non-empty value that doesn't parse is left as it is,
                ' but it is still logged.
                ReturnValue = String.Format(m_sError, "73221", "multiply by")
            End If
            ' Logged as ValueMultiplied with the multiplier "3" as the entry's value text, while
            ' ReturnValue holds the product.
            AddHistoryLogEntryStandardValueRule(73221, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueMultiplied, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "3")
        End If

        ' The result of the last rule that acted; with the base rule always passing, it is never
        ' left empty.
        Return ReturnValue

    End Function

#End Region

#Region "Get_Single_Value For Window - Case 556"

    ''' <summary>
    ''' Case 556 returns "2" when the relevant moulding installation answer is "Both Sides", and "1"
    ''' otherwise. AssemblyID 52 selects the sidelite question, and any other id selects the door
    ''' question. There is no multiply step, so the value never goes above 2.
    ''' </summary>
    Private Function GetWindowPartValue_Case556(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, PartID As Integer) As String

        Dim ActiveWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim ActiveGApp As WeltaRia.AGrilleApp = Nothing
        Dim ActiveWindow As WeltaRia.AWindow = SourceWindow
        Dim RuleInfo As NonCS_BillOfMaterials.BOMRule

        ActiveWrap = ActiveWindow.ParentWrapping
        ActiveGApp = ActiveWindow.Grilleapp

        RuleInfo = New NonCS_BillOfMaterials.BOMRule
        RuleInfo.Window = ActiveWindow
        RuleInfo.Wrapping = ActiveWrap
        RuleInfo.GrilleApp = ActiveGApp


        'User Code Goes here

        Dim UnitVal As String = String.Empty

        'User Code Goes here

        Dim ReturnValue As String = String.Empty

        'Standard Code Starts here

        Dim blnRulePass As Boolean

        ' Exposes the two moulding installation answers tested below; only one is read per call.
        Dim itm As New WindowInfo_WNPV556(ActiveWindow)


        'no special conditions

        blnRulePass = True

        ' Base rule with no condition: the quantity starts at "1" and is logged under 73224.
        If blnRulePass Then
            UnitVal = "1"
            ReturnValue = UnitVal
            AddHistoryLogEntryStandardValueRule(73224, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "1")
        End If

        'User Code Goes here
        RuleInfo.SetMainProperties(73225, 0, 0, 556, 0, 0)
        ' Here AssemblyID 52, rather than 155 as in case 555, switches between the sidelite and
        ' door questions. The opposite AssemblyID tests mean exactly one CSRuleVariableValue
        ' lookup runs, tagged with rule 73225 by the SetMainProperties call just above.
        blnRulePass =
             (AssemblyID = 52 AndAlso
              CSRuleVariableValue(RuleInfo,
                                  New RuleVariable("QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer",
                                                   RuleVariableTypes.Question,
                                                   itm.QV2_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer,
                                                   RuleSections.NotSpecified,
                                                   "Sidelite Panel",
                                                   "Sidelite Prestige Moulding Installation")) =
                 "Both Sides") OrElse
             (AssemblyID <> 52 AndAlso
              CSRuleVariableValue(RuleInfo,
                                  New RuleVariable("QV4_DoorPanel_PrestigeMouldingInstallationAnswer",
                                                   RuleVariableTypes.Question,
                                                   itm.QV4_DoorPanel_PrestigeMouldingInstallationAnswer,
                                                   RuleSections.NotSpecified,
                                                   "Door Panel",
                                                   "Prestige Moulding Installation")) =
                 "Both Sides")

        ' A pass overwrites the base "1" with "2"; both the 73224 and 73225 entries are then in
        ' the history for this call.
        If blnRulePass Then
            UnitVal = "2"
            ReturnValue = UnitVal
            AddHistoryLogEntryStandardValueRule(73225, ReturnValue, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.ValueSet, NonCS_BillOfMaterials.BomHistoryTargets.ThisPart, "2")
        End If


        ' Either "1" or "2", never empty, since the base rule always runs first.
        Return ReturnValue

    End Function

#End Region


End Class
