' Computes bill-of-materials instruction values for a window, with one private function per case
' number (524, 485, 486, 487, 23, 676), each returning a string. Every case function starts the
' same way: it loads the window, its parent wrapping and its grille app into a BOMRule, and most
' build a case-specific WindowInfo object holding the window's answers. The function then either
' decides the value inline or hands it to helper functions with an _R suffix. Those helpers take
' the value so far as rc and either replace it or subtract a constant from it, and some chain
' further helpers when the product type or assembly ID splits the logic. Each value change is
' followed by a history log entry that records the rule number, the new value and whether the
' value was set or subtracted.
Imports ZALDETIA.Components
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interfaces

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Maps the frame weatherstrip colour answer to a two-letter code. Each of the four rules
    ''' compares the same answer with a different colour. If none matches, the result stays empty.
    ''' If more than one matched, the last assignment would win.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case524(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Starts empty so that an unmatched colour returns an empty string rather than Nothing.
        GetWindowInstructionValue_Case524 = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        parentWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        ' The rule object carries the window context into CSRuleVariableValue. The calls to
        ' SetMainProperties below re-point it at each rule before that rule is evaluated.
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = parentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strTemp As String = String.Empty

        ' Wraps the window so the weatherstrip colour answer can be read as
        ' winProps.QV2_Frame_WeatherstripColorAnswer.
        Dim winProps As New WindowInfo_WNAIV524(oWindow)
        ' The first argument is the rule number that is logged if this rule fires, and the third
        ' is this function's case number. It must be set before the comparison so that the
        ' variable lookup is attributed to rule 42917.
        oRule.SetMainProperties(42917, 0, 524, 0, 0, 0)

        ' For example, an answer of "Black" yields "BK". The history entry logs rule 42917 with
        ' the action Set, the current assembly as target, and the constant that was applied.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.List, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.Frame, "Frame", "Weatherstrip Color")) = "Black" Then strTemp = "BK" : GetWindowInstructionValue_Case524 = strTemp : AddHistoryLogEntryStandardValueRule(42917, GetWindowInstructionValue_Case524, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "BK")
        oRule.SetMainProperties(42918, 0, 524, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.List, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.Frame, "Frame", "Weatherstrip Color")) = "White" Then strTemp = "WH" : GetWindowInstructionValue_Case524 = strTemp : AddHistoryLogEntryStandardValueRule(42918, GetWindowInstructionValue_Case524, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "WH")
        oRule.SetMainProperties(50543, 0, 524, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.List, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.Frame, "Frame", "Weatherstrip Color")) = "Beige" Then strTemp = "BE" : GetWindowInstructionValue_Case524 = strTemp : AddHistoryLogEntryStandardValueRule(50543, GetWindowInstructionValue_Case524, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "BE")
        oRule.SetMainProperties(53335, 0, 524, 0, 0, 0)

        ' "Commercial Brown" is the only multi-word colour and maps to "BR". Any colour outside
        ' the four listed leaves the result empty.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.List, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.Frame, "Frame", "Weatherstrip Color")) = "Commercial Brown" Then strTemp = "BR" : GetWindowInstructionValue_Case524 = strTemp : AddHistoryLogEntryStandardValueRule(53335, GetWindowInstructionValue_Case524, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "BR")

    End Function


    ''' <summary>
    ''' Chooses between two rule helpers by assembly ID. The two conditions are exact complements,
    ''' so exactly one helper runs and supplies the whole result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case485(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case485 = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        parentWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = parentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim winProps As New WindowInfo_WNAIV485(oWindow)
        ' The lookup attributes are built here because the 164–166 branch reads another assembly's
        ' Frame Depth and evaluates a custom condition.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Passes the still-empty function result as rc, so each helper starts from an empty value.
        If AssemblyID <> 164 AndAlso AssemblyID <> 165 AndAlso AssemblyID <> 166 Then
            GetWindowInstructionValue_Case485 = GetWindowInstructionValue_Case485_R74034(AssemblyID, InstructionID, GetWindowInstructionValue_Case485, oRule, winProps, oAttributes)
        End If
        ' Assembly IDs 164, 165 and 166 take the frame-depth-based calculation instead of the
        ' fixed value.
        If AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
            GetWindowInstructionValue_Case485 = GetWindowInstructionValue_Case485_R74044(AssemblyID, InstructionID, GetWindowInstructionValue_Case485, oRule, winProps, oAttributes)
        End If

    End Function


    ''' <summary>
    ''' Sets the value to the constant "0.5" for every assembly outside 164–166, logged as rule
    ''' 51071. The oRule, winProps and oAttributes parameters are not read here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case485_R74034(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV485, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim strTemp As String = String.Empty

        ' The condition is always True, so the constant is always applied and rc is always
        ' overwritten.
        If True Then
            strTemp = "0.5"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(51071, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "0.5")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Starts from the Frame Depth instruction value of the current assembly and subtracts 2.25
    ''' when the custom condition AcI431Cclp holds, or 3.125 when it does not. For example, a depth
    ''' of "5.5" becomes 3.25 when the condition holds and 2.375 otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case485_R74044(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV485, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' The rc argument is not used as a starting value here; the result is reset and then
        ' replaced by the Frame Depth value.
        GetWindowInstructionValue_Case485_R74044 = String.Empty

        Dim strTemp As String = String.Empty
        Dim fTemp As Single = 0.0
        Dim fWidth As Single = 0.0

        ' Reads the value another instruction produced for the current assembly. The history entry
        ' stores the virtual function name and its two arguments so the source can be traced.
        strTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Depth")
        GetWindowInstructionValue_Case485_R74044 = strTemp
        AddHistoryLogEntryVirtualFunctionRule(74035, GetWindowInstructionValue_Case485_R74044, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Depth"})
        ' Evaluates the custom condition only when the CFNotSet flag says it has not been computed
        ' yet, then clears the flag. Later checks on the same winProps object therefore reuse the
        ' cached result.
        If winProps.CFNotSet_AcI431Cclp Then winProps.CF_AcI431Cclp = CustomCondition("AcI431Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI431Cclp = False
        ' This branch and the one guarded by Not below test the same cached flag, so exactly one
        ' of the two subtractions is applied.
        If winProps.CF_AcI431Cclp Then
            strTemp = "2.25"
            ' The subtraction happens only when the current value parses as a Single. If the
            ' constant fails to parse, the result is replaced by that raw constant text.
            If FormatAsSingle(GetWindowInstructionValue_Case485_R74044, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case485_R74044 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case485_R74044 = strTemp
                End If
            Else
                ' An unparsable but non-empty depth is left unchanged. Only an empty value is
                ' replaced by the m_sError message, formatted with the rule number and the
                ' operation name.
                If GetWindowInstructionValue_Case485_R74044.Length = 0 Then GetWindowInstructionValue_Case485_R74044 = String.Format(m_sError, "74036", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(74036, GetWindowInstructionValue_Case485_R74044, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "2.25")
        End If
        ' Re-checks the cache flag in case this block runs on its own. After the first check the
        ' flag is already False, so CustomCondition is not called again.
        If winProps.CFNotSet_AcI431Cclp Then winProps.CF_AcI431Cclp = CustomCondition("AcI431Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI431Cclp = False
        If Not winProps.CF_AcI431Cclp Then
            strTemp = "3.125"
            If FormatAsSingle(GetWindowInstructionValue_Case485_R74044, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case485_R74044 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case485_R74044 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case485_R74044.Length = 0 Then GetWindowInstructionValue_Case485_R74044 = String.Format(m_sError, "74037", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(74037, GetWindowInstructionValue_Case485_R74044, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "3.125")
        End If

    End Function


    ''' <summary>
    ''' Splits the same way as case 485 on assembly IDs 164–166, but neither helper needs lookup
    ''' attributes, so none are built.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case486(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case486 = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        parentWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = parentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim winProps As New WindowInfo_WNAIV486(oWindow)
        ' The two conditions are complements, so exactly one helper runs and its return value
        ' becomes the result.
        If AssemblyID <> 164 AndAlso AssemblyID <> 165 AndAlso AssemblyID <> 166 Then
            GetWindowInstructionValue_Case486 = GetWindowInstructionValue_Case486_R74038(AssemblyID, InstructionID, GetWindowInstructionValue_Case486, oRule, winProps)
        End If
        If AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
            GetWindowInstructionValue_Case486 = GetWindowInstructionValue_Case486_R74045(AssemblyID, InstructionID, GetWindowInstructionValue_Case486, oRule, winProps)
        End If

    End Function


    ''' <summary>
    ''' Assembly 13 gets the fixed value "1.1875" under rule 28587. Every other assembly gets a
    ''' numeric frame thickness looked up from the frame thickness answer under rule 58477. The two
    ''' conditions are complementary, so rc is set once.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case486_R74038(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV486) As String

        Dim strTemp As String = String.Empty
        Dim qv2Answer As String = ""

        ' rc arrives empty from the caller, so this assignment or the lookup below supplies the
        ' only value.
        If AssemblyID = 13 Then
            strTemp = "1.1875"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(28587, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "1.1875")
        End If
        ' Set before the assembly check so that rule 58477 is active if the lookup branch runs.
        ' For assembly 13 the call has no visible effect on the result.
        oRule.SetMainProperties(58477, 0, 486, 0, 0, 0)

        If AssemblyID <> 13 Then
            ' Points the rule at lookup 281, column 325. The same column code "325" is passed to
            ' LookupAttribute below, and the answer is read in the Lookup section.
            oRule.SetLookupProperties(281, 325, "Frame Thickness Numeric")
            qv2Answer = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.List, winProps.QV2_Frame_FrameThicknessAnswer, RuleSections.Lookup, "Frame", "Frame Thickness"))
            ' Uses the frame thickness answer as the key and returns the attribute from column
            ' 325. Whatever the lookup returns, including an empty string, becomes rc.
            strTemp = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(qv2Answer, String.Empty, String.Empty, "325")
            rc = strTemp
            AddHistoryLogEntryLookupTableRule(58477, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Frame Thickness Numeric")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Used for assemblies 164–166. It always sets the value to "2.4375", logged as rule 74039, and
    ''' ignores its other inputs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case486_R74045(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV486) As String

        Dim strTemp As String = String.Empty

        If True Then
            strTemp = "2.4375"
            rc = strTemp
            AddHistoryLogEntryStandardValueRule(74039, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "2.4375")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Splits on assembly IDs 164–166 in the same way as case 485. Both helpers receive the lookup
    ''' attributes because they read question values or another assembly's instruction value and
    ''' evaluate custom conditions.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case487(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case487 = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        parentWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = parentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim winProps As New WindowInfo_WNAIV487(oWindow)
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If AssemblyID <> 164 AndAlso AssemblyID <> 165 AndAlso AssemblyID <> 166 Then
            GetWindowInstructionValue_Case487 = GetWindowInstructionValue_Case487_R74043(AssemblyID, InstructionID, GetWindowInstructionValue_Case487, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
            GetWindowInstructionValue_Case487 = GetWindowInstructionValue_Case487_R74046(AssemblyID, InstructionID, GetWindowInstructionValue_Case487, oRule, winProps, oAttributes)
        End If

    End Function


    ''' <summary>
    ''' Derives a jamb width and then passes it to a product-type-specific helper that subtracts a
    ''' further constant. For a standard jamb answer the value is the Jamb Width float. For "Other
    ''' (Jamb Extension Included)" it is Custom Jamb Overall Width minus Custom Interior Jamb
    ''' Extension Width; for example, 6.5 minus 2 gives 4.5.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case487_R74043(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV487, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        GetWindowInstructionValue_Case487_R74043 = String.Empty

        Dim strTemp As String = String.Empty
        Dim fTemp As Single = 0.0
        Dim fWidth As Single = 0.0

        ' Selects rule 51073 before testing the jamb width answer, so the first comparison is
        ' attributed to it.
        oRule.SetMainProperties(51073, 0, 487, 0, 0, 0)

        ' This test and the one below compare the same answer with the same text using <> and =,
        ' so only one of the two width sources applies.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" Then
            strTemp = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
            GetWindowInstructionValue_Case487_R74043 = strTemp
            rc = strTemp
            AddHistoryLogEntryVirtualFunctionRule(51073, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Get Question Float Value (Window)", New String() {"Frame", "Jamb Width"})
        End If
        oRule.SetMainProperties(28588, 0, 487, 0, 0, 0)

        ' The custom jamb branch changes the active rule three times: 28588 for reading the
        ' overall width and 51074 for the subtraction.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.List, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" Then
            strTemp = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
            GetWindowInstructionValue_Case487_R74043 = strTemp
            rc = strTemp
            AddHistoryLogEntryVirtualFunctionRule(28588, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Get Question Float Value (Window)", New String() {"Frame", "Custom Jamb Overall Width"})
            ' Switches to rule 51074 before reading the extension width, which is then subtracted
            ' from the overall width already held in the function result.
            oRule.SetMainProperties(51074, 0, 487, 0, 0, 0)

            strTemp = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Interior Jamb Extension Width")
            ' The subtraction works on the function result, not on rc. rc keeps the unsubtracted
            ' overall width, but rc is not read again in this function.
            If FormatAsSingle(GetWindowInstructionValue_Case487_R74043, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case487_R74043 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case487_R74043 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case487_R74043.Length = 0 Then GetWindowInstructionValue_Case487_R74043 = String.Format(m_sError, "51074", "subtract from")
            End If
            AddHistoryLogEntryVirtualFunctionRule(51074, GetWindowInstructionValue_Case487_R74043, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "Get Question Float Value (Window)", New String() {"Frame", "Custom Interior Jamb Extension Width"})
        End If
        ' Non-ADW products apply the condition-based subtraction in R80105, and ADW products the
        ' assembly-based one in R80107. The two conditions are complements, so exactly one runs on
        ' the jamb width computed above.
        If winProps.iPType <> WeltaRia.ProductTypes.ccADW Then GetWindowInstructionValue_Case487_R74043 = GetWindowInstructionValue_Case487_R80105(AssemblyID, InstructionID, GetWindowInstructionValue_Case487_R74043, oRule, winProps, oAttributes)
        If winProps.iPType = WeltaRia.ProductTypes.ccADW Then GetWindowInstructionValue_Case487_R74043 = GetWindowInstructionValue_Case487_R80107(AssemblyID, InstructionID, GetWindowInstructionValue_Case487_R74043, oRule, winProps, oAttributes)

    End Function


    ''' <summary>
    ''' Subtracts 2.25 from the incoming width when the custom condition A13I509Cclp holds,
    ''' otherwise 3.125. For example, a width of 4.5625 becomes 2.3125 or 1.4375.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case487_R80105(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV487, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Unlike R74044, this helper starts from the rc passed in, so the jamb width computed by
        ' the caller is kept and then reduced.
        GetWindowInstructionValue_Case487_R80105 = rc

        Dim strTemp As String = String.Empty
        Dim fTemp As Single = 0.0
        Dim fWidth As Single = 0.0

        ' Caches the A13I509Cclp result on winProps through its CFNotSet flag. Both branches below
        ' then read the same value, and exactly one of them applies.
        If winProps.CFNotSet_A13I509Cclp Then winProps.CF_A13I509Cclp = CustomCondition("A13I509Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_A13I509Cclp = False
        If winProps.CF_A13I509Cclp Then
            strTemp = "2.25"
            If FormatAsSingle(GetWindowInstructionValue_Case487_R80105, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case487_R80105 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case487_R80105 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case487_R80105.Length = 0 Then GetWindowInstructionValue_Case487_R80105 = String.Format(m_sError, "74643", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(74643, GetWindowInstructionValue_Case487_R80105, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "2.25")
        End If
        If winProps.CFNotSet_A13I509Cclp Then winProps.CF_A13I509Cclp = CustomCondition("A13I509Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_A13I509Cclp = False
        ' The complementary branch subtracts 3.125 under rule 74644. An empty incoming width
        ' becomes an m_sError message instead of a number.
        If Not winProps.CF_A13I509Cclp Then
            strTemp = "3.125"
            If FormatAsSingle(GetWindowInstructionValue_Case487_R80105, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case487_R80105 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case487_R80105 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case487_R80105.Length = 0 Then GetWindowInstructionValue_Case487_R80105 = String.Format(m_sError, "74644", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(74644, GetWindowInstructionValue_Case487_R80105, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "3.125")
        End If

    End Function


    ''' <summary>
    ''' Handles ADW products. Assembly 79 subtracts 2.25 (rule 80108) and every other assembly
    ''' subtracts 3.125 (rule 80106). Because the two assembly tests are complements, exactly one
    ''' subtraction applies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case487_R80107(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV487, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        GetWindowInstructionValue_Case487_R80107 = rc

        Dim strTemp As String = String.Empty
        Dim fTemp As Single = 0.0
        Dim fWidth As Single = 0.0

        ' With an incoming value of 4.5, any assembly other than 79 yields 1.375.
        If AssemblyID <> 79 Then
            strTemp = "3.125"
            If FormatAsSingle(GetWindowInstructionValue_Case487_R80107, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case487_R80107 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case487_R80107 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case487_R80107.Length = 0 Then GetWindowInstructionValue_Case487_R80107 = String.Format(m_sError, "80106", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(80106, GetWindowInstructionValue_Case487_R80107, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "3.125")
        End If
        ' For assembly 79 the same 4.5 yields 2.25. If the incoming value does not parse and is
        ' non-empty, it is returned unchanged.
        If AssemblyID = 79 Then
            strTemp = "2.25"
            If FormatAsSingle(GetWindowInstructionValue_Case487_R80107, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case487_R80107 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case487_R80107 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case487_R80107.Length = 0 Then GetWindowInstructionValue_Case487_R80107 = String.Format(m_sError, "80108", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(80108, GetWindowInstructionValue_Case487_R80107, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "2.25")
        End If

    End Function


    ''' <summary>
    ''' Repeats the R74044 calculation for case 487 with rule numbers 74040–74042. It takes the
    ''' current assembly's Frame Depth and subtracts 2.25 or 3.125 depending on AcI431Cclp.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case487_R74046(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV487, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        GetWindowInstructionValue_Case487_R74046 = String.Empty

        Dim strTemp As String = String.Empty
        Dim fTemp As Single = 0.0
        Dim fWidth As Single = 0.0

        ' The result is reset and then replaced by the Frame Depth value, so the rc passed in does
        ' not affect the outcome.
        strTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Depth")
        GetWindowInstructionValue_Case487_R74046 = strTemp
        AddHistoryLogEntryVirtualFunctionRule(74040, GetWindowInstructionValue_Case487_R74046, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Depth"})
        ' The cache flag is on the WindowInfo_WNAIV487 object created by the caller, so the
        ' condition is evaluated at most once per call to case 487.
        If winProps.CFNotSet_AcI431Cclp Then winProps.CF_AcI431Cclp = CustomCondition("AcI431Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI431Cclp = False
        If winProps.CF_AcI431Cclp Then
            strTemp = "2.25"
            If FormatAsSingle(GetWindowInstructionValue_Case487_R74046, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case487_R74046 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case487_R74046 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case487_R74046.Length = 0 Then GetWindowInstructionValue_Case487_R74046 = String.Format(m_sError, "74041", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(74041, GetWindowInstructionValue_Case487_R74046, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "2.25")
        End If
        If winProps.CFNotSet_AcI431Cclp Then winProps.CF_AcI431Cclp = CustomCondition("AcI431Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_AcI431Cclp = False
        If Not winProps.CF_AcI431Cclp Then
            strTemp = "3.125"
            If FormatAsSingle(GetWindowInstructionValue_Case487_R74046, fTemp) Then
                If FormatAsSingle(strTemp, fWidth) Then
                    fTemp = fTemp - fWidth : GetWindowInstructionValue_Case487_R74046 = SingleToString(fTemp)
                Else : GetWindowInstructionValue_Case487_R74046 = strTemp
                End If
            Else
                If GetWindowInstructionValue_Case487_R74046.Length = 0 Then GetWindowInstructionValue_Case487_R74046 = String.Format(m_sError, "74042", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(74042, GetWindowInstructionValue_Case487_R74046, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.CurrentAssembly, "3.125")
        End If

    End Function


    ''' <summary>
    ''' Looks up the sill finish attribute for the window's sill finish answer, logged as lookup
    ''' rule 1569.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case23(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case23 = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        parentWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = parentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim lookupvalue As String = String.Empty
        Dim qv2Answer As String = ""

        Dim winProps As New WindowInfo_WNAIV23(oWindow)
        oRule.SetMainProperties(1569, 0, 23, 0, 0, 0)

        If True Then
            ' Points the rule at lookup 283, column 329. The same column code "329" is passed to
            ' LookupAttribute below.
            oRule.SetLookupProperties(283, 329, "Frame Sill Finish")
            qv2Answer = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", RuleVariableTypes.List, winProps.QV2_Frame_SillFinishAnswer, RuleSections.Lookup, "Frame", "Sill Finish"))
            ' The lookup result is returned as is, so an answer with no matching attribute
            ' produces whatever LookupAttribute returns for it.
            lookupvalue = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(qv2Answer, String.Empty, String.Empty, "329")
            GetWindowInstructionValue_Case23 = lookupvalue
            AddHistoryLogEntryLookupTableRule(1569, GetWindowInstructionValue_Case23, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "Frame Sill Finish")
        End If

    End Function


    ''' <summary>
    ''' Always returns "C-Channel" and logs it as rule 57586. The rule object is built but not
    ''' consulted.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case676(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        GetWindowInstructionValue_Case676 = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        parentWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = parentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strTemp As String = String.Empty

        ' The condition is always True, so the constant is applied for every window and assembly.
        If True Then
            strTemp = "C-Channel"
            GetWindowInstructionValue_Case676 = strTemp
            AddHistoryLogEntryStandardValueRule(57586, GetWindowInstructionValue_Case676, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.CurrentAssembly, "C-Channel")
        End If

    End Function


End Class
