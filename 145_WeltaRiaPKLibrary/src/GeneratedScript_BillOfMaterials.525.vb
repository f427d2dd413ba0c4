' Computes bill-of-materials quantity strings for individual window parts, with one function per
' part case, inside a partial class built on NonCS_BillOfMaterials. Each Case function starts from
' an empty string and builds a BOMRule from the source window, its parent wrapping and its grille
' app. It then sets a fixed quantity, picks a quantity from question answers read through
' CSRuleVariableValue, or reads a float answer and adjusts it. The _R helpers take the running
' value as rc and return the adjusted string, so the caller must store each helper's result before
' the next step uses it. Arithmetic steps pass the quantity through FormatAsSingle and
' SingleToString, and each step that runs writes a history entry recording its action, the
' resulting value and the operand or function used.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Main Window Part Value Functions"

    ''' <summary>
    ''' Adds 1 to the incoming quantity only when AssemblyID is 169. For any other assembly, rc is
    ''' returned exactly as it came in and no history entry is written. Example: rc = "3" parses to
    ''' 3, then 3 + 1 = 4, and SingleToString turns that back into the returned string.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R84191(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim fTemp As Single
        Dim sTemp As String
        sTemp = String.Empty
        fTemp = 0
        Dim fTemp2 As Single
        fTemp2 = 0

        '*** Add the Hole to stack.
        If AssemblyID = 169 Then
            sTemp = "1"
            ' FormatAsSingle reports through its Boolean result whether rc could be read as a
            ' number and places that number in fTemp. The sum is formed only when both rc and the
            ' constant operand parse.
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp + fTemp2
                    rc = SingleToString(fTemp)
                Else
                    ' Reached only when the constant operand itself fails to parse. In that case
                    ' the quantity is replaced by the operand text instead of being added to.
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                ' When rc cannot be read as a number, it is changed only if it is empty. It then
                ' becomes the m_sError template filled with this step's ID and the verb "add to".
                ' A non-empty value that cannot be parsed passes through unchanged.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "84192", "add to")
                End If
            End If
            ' The entry is written after the arithmetic, so it records the final rc with the Add
            ' action and operand "1". That final rc may be the sum, the operand or the error text.
            AddHistoryLogEntryStandardValueRule(84192, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_4_Add, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Same add-one step as the 169 helper, but it fires only for AssemblyID 170 and logs under
    ''' step 84194. Other assemblies get rc back untouched and produce no history entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R84193(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim fTemp As Single
        Dim sTemp As String
        sTemp = String.Empty
        fTemp = 0
        Dim fTemp2 As Single
        fTemp2 = 0

        '*** Add the Hole to stack.
        If AssemblyID = 170 Then
            sTemp = "1"
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp + fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                ' The error text is built only for an empty rc, and it carries this helper's own
                ' step ID so the history can tell the helpers apart.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "84194", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(84194, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_4_Add, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Adds 1 when AssemblyID is either 169 or 170 and logs under step 84196. Each call sees only
    ''' the rc it is handed, so the result depends on what earlier steps already did to that value.
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R84195(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim fTemp As Single
        Dim sTemp As String
        sTemp = String.Empty
        fTemp = 0
        Dim fTemp2 As Single
        fTemp2 = 0

        '*** Add the Hole to stack.
        If AssemblyID = 169 OrElse AssemblyID = 170 Then
            sTemp = "1"
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp + fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "84196", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(84196, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_4_Add, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Adds 1 for AssemblyID 174 or 175 and logs under step 84198. Example: rc "0" for assembly 175
    ''' becomes "1". If FormatAsSingle rejects an empty rc, the result is the formatted error text
    ''' rather than "1".
    ''' </summary>
    Private Function GetWindowPartValue_Case592_R84197(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV592) As String
        Dim fTemp As Single
        Dim sTemp As String
        sTemp = String.Empty
        fTemp = 0
        Dim fTemp2 As Single
        fTemp2 = 0

        '*** Add the Hole to stack.
        If AssemblyID = 174 OrElse AssemblyID = 175 Then
            sTemp = "1"
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp + fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "84198", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(84198, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_4_Add, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Sets the quantity from the Complete Door question. The half-door answer gives "2", the
    ''' complete-door answer gives "4", and any other answer leaves the empty string. Both checks
    ''' compare the same variable with different literals, so at most one assignment takes effect,
    ''' and the Replace entry that is logged matches the returned value.
    ''' </summary>
    Private Function GetWindowPartValue_Case593(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        ' SourceWindow must not be Nothing, because its ParentWrapping and Grilleapp are read
        ' directly here.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' oRule is passed to CSRuleVariableValue together with each RuleVariable, so the window,
        ' wrapping and grille app are filled in before any evaluation takes place.
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        ' oProps holds the current answer values, such as QV2_Frame_CompleteDoorAnswer, that get
        ' wrapped into each RuleVariable below.
        Dim oProps As New WindowInfo_WNPV593(oWindow)

        '*** Skipping target condition rule for rule ID 593.

        oRule.SetMainProperties(83812, 0, 0, 593, 0, 0)
        ' oRule was given target 83812 just above, so this evaluation runs under that target. The
        ' string comparison is exact, so any other answer, including an unanswered question,
        ' leaves bDone False.
        bDone = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.RVT_1_Question, oProps.QV2_Frame_CompleteDoorAnswer, RuleSections.RS_0_Undefined, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)"
        If bDone Then
            rcTemp = "2"
            rc = rcTemp
            ' This is a Replace step, so whatever rc held before is discarded. The log records "2"
            ' as both the result and the operand.
            AddHistoryLogEntryStandardValueRule(83812, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "2")
        End If

        '*** Start processing rule ID 593.

        '*** Define rule 593 based on target ID 83814.
        oRule.SetMainProperties(83814, 0, 0, 593, 0, 0)
        ' This check is evaluated under target 83814 after SetMainProperties is called again.
        ' bDone is overwritten here, so the outcome of the first check does not carry over.
        bDone = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", RuleVariableTypes.RVT_1_Question, oProps.QV2_Frame_CompleteDoorAnswer, RuleSections.RS_0_Undefined, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)"
        If bDone Then
            rcTemp = "4"
            rc = rcTemp
            ' Logged only when the complete-door answer matched. When neither answer matches, the
            ' function returns an empty string and writes no history entry.
            AddHistoryLogEntryStandardValueRule(83814, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "4")
        End If

        '*** Start processing rule ID 593.

        GetWindowPartValue_Case593 = rc
    End Function
    ''' <summary>
    ''' Returns the fixed quantity "1". bDone is set True before the If, so the Replace step and its
    ''' history entry under 84008 run on every call. AssemblyID and PartID do not affect the value;
    ''' they only appear in the log.
    ''' </summary>
    Private Function GetWindowPartValue_Case594(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        ' No condition is evaluated for this rule, so the guarded block below is always taken.
        bDone = True

        '*** Skipping target condition rule for rule ID 594.
        '*** Start processing rule ID 594.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            ' The result is logged as a Replace with operand "1", which matches the returned
            ' value.
            AddHistoryLogEntryStandardValueRule(84008, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case594 = rc
    End Function
    ''' <summary>
    ''' Same fixed-quantity pattern as Case594: always returns "1" and logs step 84110 as a Replace.
    ''' </summary>
    Private Function GetWindowPartValue_Case595(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 595.
        '*** Start processing rule ID 595.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            ' The step ID written here is the only thing that separates this case's history from
            ' the other fixed-quantity cases.
            AddHistoryLogEntryStandardValueRule(84110, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case595 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 583, always logged under step 84654's neighbour ID 83654 as a
    ''' Replace of the BOM quantity.
    ''' </summary>
    Private Function GetWindowPartValue_Case583(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 583.
        '*** Start processing rule ID 583.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(83654, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case583 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 584, logged under 83655. SourceWindow must still be non-Nothing,
    ''' because the initialisation reads its ParentWrapping.
    ''' </summary>
    Private Function GetWindowPartValue_Case584(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 584.
        '*** Start processing rule ID 584.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(83655, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case584 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 585, logged under 83656. The returned value does not depend on
    ''' any question answer.
    ''' </summary>
    Private Function GetWindowPartValue_Case585(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 585.
        '*** Start processing rule ID 585.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(83656, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case585 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 586, logged under 83657.
    ''' </summary>
    Private Function GetWindowPartValue_Case586(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 586.
        '*** Start processing rule ID 586.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(83657, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case586 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 590, logged under 83679.
    ''' </summary>
    Private Function GetWindowPartValue_Case590(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 590.
        '*** Start processing rule ID 590.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(83679, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case590 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 574, logged under 80480.
    ''' </summary>
    Private Function GetWindowPartValue_Case574(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 574.
        '*** Start processing rule ID 574.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(80480, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case574 = rc
    End Function
    ''' <summary>
    ''' Derives a quantity from the frame jamb answers. It takes either the other jamb extension
    ''' width or the custom jamb overall width, subtracts the base jamb depth, and then hands the
    ''' difference to one of two helpers chosen by series ID. Example: a width of 10 and a base
    ''' depth of 4 give "6". Series 21 to 24 send that value through R89662, and every other series
    ''' sends it through R89663.
    ''' </summary>
    Private Function GetWindowPartValue_Case577(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim bDone As Boolean
        ' oProps supplies the jamb answers and iSeriesID. oAttributes links the window and
        ' assembly for GetWindowQuestionCurrentFloatValue and is passed on to the helpers for
        ' their CustomBOMValue calls.
        Dim oProps As New WindowInfo_WNPV577(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim sFind As String
        sFind = String.Empty
        Dim fTemp As Single
        Dim fTemp2 As Single
        fTemp = 0
        fTemp2 = 0

        '*** Skipping target condition rule for rule ID 577.

        '*** Skipping flag condition rule for rule ID 577.

        '*** Start processing rule ID 577.

        '*** Define rule 577 based on target ID 82488.
        oRule.SetMainProperties(82488, 0, 0, 577, 0, 0)

        ' First branch: the jamb width must be the included-extension option, and the other-width
        ' answer must be neither Custom nor Unanswered. AndAlso stops at the first test that
        ' fails, so the later lookups run only when the earlier ones pass. When it matches, the
        ' float answer replaces rc.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.RVT_1_Question, oProps.QV2_Frame_JambWidthAnswer, RuleSections.RS_0_Undefined, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.RVT_1_Question, oProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.RS_0_Undefined, "Frame", "Other Jamb Extension Width")) = "Custom") = False AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.RVT_1_Question, oProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.RS_0_Undefined, "Frame", "Other Jamb Extension Width")) = "Unanswered") = False Then
            sFind = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Other Jamb Extension Width")
            rc = sFind
            AddHistoryLogEntryVirtualFunctionRule(82488, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "Get Question Float Value (Window)", "Frame", "Other Jamb Extension Width")
        End If

        '*** Skipping target condition rule for rule ID 577.

        '*** Skipping flag condition rule for rule ID 577.

        '*** Define rule 577 based on target ID 82489.
        oRule.SetMainProperties(82489, 0, 0, 577, 0, 0)

        ' The second branch requires the Custom answer, which the first branch excludes, so at
        ' most one of the two sets rc. When neither applies, rc is still empty when it reaches the
        ' subtraction.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.RVT_1_Question, oProps.QV2_Frame_JambWidthAnswer, RuleSections.RS_0_Undefined, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.RVT_1_Question, oProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.RS_0_Undefined, "Frame", "Other Jamb Extension Width")) = "Custom" Then
            sFind = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
            rc = sFind
            AddHistoryLogEntryVirtualFunctionRule(82489, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")
        End If

        '*** Skipping target condition rule for rule ID 577.

        '*** Skipping flag condition rule for rule ID 577.

        sFind = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Base Jamb Depth")
        'Subtract base jamb depth from window width.
        If FormatAsSingle(rc, fTemp) Then
            ' The base jamb depth is read whatever the branches above did. Both strings must parse
            ' for the subtraction to happen; if sFind does not parse, rc is replaced by the raw
            ' sFind text.
            If FormatAsSingle(sFind, fTemp2) Then
                fTemp = fTemp - fTemp2
                rc = SingleToString(fTemp)
            Else
                rc = sFind
            End If
        Else 'If we can't format the original value as a single, just use the new value.
            ' This path is reached when FormatAsSingle rejects rc, for example when neither branch
            ' set it. The subtraction is skipped, and an empty rc becomes the error text, which is
            ' then passed on to the series helpers.
            If rc.Length = 0 Then
                rc = String.Format(m_sError, "82490", "subtract from")
            End If
        End If
        ' The subtract step is logged on every call, including the error path, so the history
        ' always shows the base-depth deduction for this case.
        AddHistoryLogEntryVirtualFunctionRule(82490, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_5_Subtract, BomHistoryTargets.BHT_3_BOMQuantity, "Get Question Float Value (Window)", "Frame", "Base Jamb Depth")

        ' The two series tests are exact complements, so exactly one helper runs and its return
        ' value becomes the case result.
        If oProps.iSeriesID <> 21 AndAlso oProps.iSeriesID <> 22 AndAlso oProps.iSeriesID <> 23 AndAlso oProps.iSeriesID <> 24 Then
            rc = GetWindowPartValue_Case577_R89663(AssemblyID, PartID, rc, oRule, oProps, oAttributes)
        End If
        If oProps.iSeriesID = 21 OrElse oProps.iSeriesID = 22 OrElse oProps.iSeriesID = 23 OrElse oProps.iSeriesID = 24 Then
            rc = GetWindowPartValue_Case577_R89662(AssemblyID, PartID, rc, oRule, oProps, oAttributes)
        End If

        GetWindowPartValue_Case577 = rc
    End Function
    ''' <summary>
    ''' Used for series outside 21 to 24. It divides the length by 48 and then scales it by 1.1,
    ''' which adds 10 percent. Example: rc "96" gives 96 / 48 = 2, then 2 × 1.1 = 2.2 before
    ''' rounding.
    ''' </summary>
    Private Function GetWindowPartValue_Case577_R89663(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV577, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim fTemp As Single
        Dim sTemp As String
        sTemp = String.Empty
        fTemp = 0
        Dim fTemp2 As Single
        fTemp2 = 0

        '*** Divide by 48 to get length of materials.
        If True Then
            sTemp = "48"
            ' The quotient from this step is stored without rounding; only the multiplied value
            ' further down is rounded.
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    ' fTemp2 is the parsed constant 48, so the division never has a zero divisor
                    ' when both strings parse.
                    fTemp = fTemp / fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "82492", "divide by")
                End If
            End If
            ' The divide step is logged before the multiply, so this entry records the
            ' intermediate quotient rather than the final quantity.
            AddHistoryLogEntryStandardValueRule(82492, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_3_Divide, BomHistoryTargets.BHT_3_BOMQuantity, "48")
            'Add Extra Quantity to account for additional shaved material during manufacturing.
            sTemp = "1.1"
            ' rc is parsed again from the string written just above, so the quotient passes
            ' through SingleToString between the two steps.
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp * fTemp2
                    ' Round is called with a 0.0001 step and the RD_1_Up direction. This rounding
                    ' applies only to the product.
                    fTemp = Round(fTemp, 0.0001!, RoundingDirections.RD_1_Up)
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "82496", "multiply by")
                End If
            End If
            ' Logged with operand "1.1" and the rounded result as the final value returned by this
            ' helper.
            AddHistoryLogEntryStandardValueRule(82496, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_2_Multiply, BomHistoryTargets.BHT_3_BOMQuantity, "1.1")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Used for series 21 to 24. It adds 0.25, multiplies by a cut-length factor that depends on
    ''' AssemblyID, then divides by 4608 and rounds. Example: rc "6" becomes 6.25. For assembly 216
    ''' with a factor of 2 it becomes 12.5, and 12.5 / 4608 is about 0.00271 before rounding to a
    ''' 0.0001 step.
    ''' </summary>
    Private Function GetWindowPartValue_Case577_R89662(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV577, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim fTemp As Single
        Dim sTemp As String
        sTemp = String.Empty
        fTemp = 0
        Dim fTemp2 As Single
        fTemp2 = 0

        '*** Adding an extra of 1/4" to each of the Nailer cuts allows the Packaging Department to make sure there is 1/8" clearance on both sides of the plywood cut. Also, sometimes Planers and Saws mess up so this is a buffer for that as well.
        If True Then
            sTemp = "0.25"
            ' The 0.25 padding is applied for every assembly and is done before any multiplier, so
            ' the factor scales the padded length.
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp + fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89661", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(89661, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_4_Add, BomHistoryTargets.BHT_3_BOMQuantity, "0.25")
        End If

        ' The assembly tests for 217, 216, and 214 or 215 do not overlap, so at most one factor is
        ' applied. Any other assembly goes straight to the division with the padded length.
        If AssemblyID = 217 Then
            ' CustomBOMValue runs the named routine with oAttributes, and its string result
            ' becomes the multiplier. If that string cannot be parsed, rc is replaced by it.
            sTemp = CustomBOMValue("GetPlywoodBottomCutLength2023", New CustomBOMValueParam(oAttributes))
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp * fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89664", "multiply by")
                End If
            End If
            ' Logged as a custom-function rule that names the routine, not a literal operand.
            AddHistoryLogEntryCustomFunctionRule(89664, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_2_Multiply, BomHistoryTargets.BHT_3_BOMQuantity, "GetPlywoodBottomCutLength2023")
        End If

        If AssemblyID = 216 Then
            ' The top-cut factor is applied the same way as the bottom-cut factor, under step
            ' 89666.
            sTemp = CustomBOMValue("GetPlywoodTopCutLength2023", New CustomBOMValueParam(oAttributes))
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp * fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89666", "multiply by")
                End If
            End If
            AddHistoryLogEntryCustomFunctionRule(89666, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_2_Multiply, BomHistoryTargets.BHT_3_BOMQuantity, "GetPlywoodTopCutLength2023")
        End If

        If AssemblyID = 214 OrElse AssemblyID = 215 Then
            ' Both jamb assemblies use the same routine, so they get the same factor for a given
            ' set of attributes.
            sTemp = CustomBOMValue("GetPlywoodJambCutLength2023", New CustomBOMValueParam(oAttributes))
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp * fTemp2
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89667", "multiply by")
                End If
            End If
            AddHistoryLogEntryCustomFunctionRule(89667, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_2_Multiply, BomHistoryTargets.BHT_3_BOMQuantity, "GetPlywoodJambCutLength2023")
        End If

        If True Then
            'This is to account for the fact that this quantity is being used to calculate the # of 1/4" plywood sheets that need to be cut for the sheers for all 4 sides of the window
            sTemp = "4608"
            ' Runs for every assembly, after any multiplier. The quotient is rounded with the same
            ' 0.0001 upward step used in R89663.
            If FormatAsSingle(rc, fTemp) Then
                If FormatAsSingle(sTemp, fTemp2) Then
                    fTemp = fTemp / fTemp2
                    fTemp = Round(fTemp, 0.0001!, RoundingDirections.RD_1_Up)
                    rc = SingleToString(fTemp)
                Else
                    rc = sTemp
                End If
            Else 'If we can't format the original value as a single, just use the new value.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89665", "divide by")
                End If
            End If
            ' Logged with operand "4608". This entry holds the helper's final rounded value.
            AddHistoryLogEntryStandardValueRule(89665, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_3_Divide, BomHistoryTargets.BHT_3_BOMQuantity, "4608")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 578, logged under 84105 on every call.
    ''' </summary>
    Private Function GetWindowPartValue_Case578(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 578.
        '*** Start processing rule ID 578.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(84105, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case578 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 579, logged under 84107 on every call.
    ''' </summary>
    Private Function GetWindowPartValue_Case579(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 579.
        '*** Start processing rule ID 579.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(84107, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case579 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 569, logged under 76089. The BOMRule is still built from
    ''' SourceWindow, so a Nothing window fails before the value is set.
    ''' </summary>
    Private Function GetWindowPartValue_Case569(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 569.
        '*** Start processing rule ID 569.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(76089, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case569 = rc
    End Function
    ''' <summary>
    ''' Fixed quantity "1" for rule 570, logged under 76126 as a Replace of the BOM quantity.
    ''' </summary>
    Private Function GetWindowPartValue_Case570(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        '*** Declarations
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim rc As String
        rc = String.Empty
        '*** Initializations
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim rcTemp As String
        rcTemp = String.Empty
        Dim bDone As Boolean
        bDone = True

        '*** Skipping target condition rule for rule ID 570.
        '*** Start processing rule ID 570.

        If bDone Then
            rcTemp = "1"
            rc = rcTemp
            AddHistoryLogEntryStandardValueRule(76126, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.BHA_1_Replace, BomHistoryTargets.BHT_3_BOMQuantity, "1")
        End If

        GetWindowPartValue_Case570 = rc
    End Function
#End Region

End Class
