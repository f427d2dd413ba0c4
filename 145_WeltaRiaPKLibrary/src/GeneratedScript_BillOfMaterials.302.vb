' Works out bill-of-materials values for a window, each one a text string built by running
' numbered rules in order, where any rule that fires overwrites the running result. Each top-level
' function builds a BOMRule from the window, its parent wrapping and grille app, and a per-call
' window info object. It then evaluates answer lookups and cached custom conditions and hands the
' running value to helper functions named after the rule that calls them. Case1062 yields a
' material word, Case956 a decimal text, and Case1063 a frame width or height less a deduction.
' Every rule that fires writes a history entry with its rule number.
Imports WeltaRia.DataAccess
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Generated Object Rule Getters"
    ' ******** GeneratedObjectRule Getters for AWindow ********


    Private Function GetWindowInstructionValue_Case1062(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' The three rules run in a fixed order and each can replace the result of the one before,
        ' so the last rule that fires decides the value. The first rule sets "REGULAR" with no
        ' test, so the function never returns an empty string.
        Dim sReturnValue As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow ' This SourceObject is an alias of SourceWindow
        Dim oVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' The wrapping and grille app are read from the window only so they can travel on the rule
        ' object; CSRuleVariableValue gets that object with every answer lookup, so it must be
        ' filled before the first condition.
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp


        Dim sValue As String = String.Empty

        ' Unique Window Info
        Dim winProps As WindowInfo_WNAIV1062 = New WindowInfo_WNAIV1062(oWindow)
        ' The default is logged as rule 82453, so the history holds an entry even when no later
        ' rule matches.
        If True Then
            sValue = "REGULAR"
            sReturnValue = sValue
            Me.AddHistoryLogEntryStandardValueRule(82453, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "REGULAR")
        End If


        ' The rule object is given the number of the rule about to be tested before that rule's
        ' condition runs. Moving this call below the condition would pair the lookups with the
        ' wrong rule.
        oRule.SetMainProperties(82455, 0, 0, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so this is a chain of alternatives. It fires for
        ' series 18 or 1. For any other series it needs jamb width "Other (Jamb Extension
        ' Included)" and interior "PVC Capped Inside", plus an extension width equal to one of
        ' three fixed texts, or "Custom" with a custom overall width above 9.75. Example: series
        ' 5, Custom, width 10, PVC fires, while the same window at 9.5 does not. The text
        ' comparisons are exact, including the embedded quote marks.
        If ((winProps.iSeriesID <> 18) AndAlso (winProps.iSeriesID <> 1) AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)" AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside" OrElse _
   winProps.iSeriesID = 18 OrElse _
   winProps.iSeriesID = 1 OrElse _
   (((winProps.iSeriesID <> 18) AndAlso (winProps.iSeriesID <> 1) AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "10 1/4"" (Extended to Interior)" AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside") OrElse _
   (((winProps.iSeriesID <> 18) AndAlso (winProps.iSeriesID <> 1) AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "10 1/2"" Extended to Interior" AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside") OrElse _
   (((winProps.iSeriesID <> 18) AndAlso (winProps.iSeriesID <> 1) AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
   CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) > 9.75 AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside") Then

            ' The helper receives the running value and returns its replacement.
            sReturnValue = GetWindowInstructionValue_Case1062_R82455(AssemblyID, InstructionID, sReturnValue, oRule, winProps)
        End If

        oRule.SetMainProperties(84313, 0, 1062, 0, 0, 0)

        ' Rule 82455 always fires for series 18, so a series 18 window ends as "PLYWOOD", or as
        ' "ALUMINUM" when this rule also matches. It never ends as "REGULAR".
        If ((winProps.iSeriesID = 18) AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_LumaExtensionMaterialAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_LumaExtensionMaterialAnswer, RuleSections.Frame, "Frame", "Luma Extension Material")) = "Aluminum") Then
            sValue = "ALUMINUM"
            sReturnValue = sValue
            Me.AddHistoryLogEntryStandardValueRule(84313, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "ALUMINUM")
        End If


        ' The result is returned by assigning to the function name.
        GetWindowInstructionValue_Case1062 = sReturnValue
    End Function


    ''' <summary>
    ''' Discards the incoming value and sets "PLYWOOD". The history entry is logged under 82454, not
    ''' the 82455 that the caller tested.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1062_R82455(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1062) As String

        Dim sValue As String = String.Empty
        If True Then
            sValue = "PLYWOOD"
            rc = sValue
            Me.AddHistoryLogEntryStandardValueRule(82454, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "PLYWOOD")
        End If

        Return rc
    End Function


    Private Function GetWindowInstructionValue_Case956(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Two rules can each set a decimal text. When neither fires, the result stays the empty
        ' string.
        Dim sReturnValue As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow ' This SourceObject is an alias of SourceWindow
        Dim oVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp


        Dim sValue As String = String.Empty
        Dim bCondition As Boolean

        ' Unique Window Info
        Dim winProps As WindowInfo_WNAIV956 = New WindowInfo_WNAIV956(oWindow)

        ' One attributes object is built per call and shared by every CustomCondition evaluation
        ' below.
        Dim lookupAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(72765, 0, 956, 0, 0, 0)

        ' CustomCondition runs only while the matching CFNotSet flag is True. The flag is then
        ' cleared and the stored CF value reused, so each named condition is evaluated at most
        ' once per winProps instance, even though several branches ask for it.
        If winProps.CFNotSet_IsToplitePresent Then
            winProps.CF_IsToplitePresent = Me.CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(lookupAttributes))
            winProps.CFNotSet_IsToplitePresent = False
        End If
        ' Rule 72765 works out to (no toplite and not client) or (interior "Wood Inside" and not
        ' client). The second alternative is tried only when the first is false.
        bCondition = Not winProps.CF_IsToplitePresent
        If bCondition Then
            If winProps.CFNotSet_IsClientM8733 Then
                winProps.CF_IsClientM8733 = Me.CustomCondition("IsClientM8733", New CustomBOMValueConditionParam(lookupAttributes))
                winProps.CFNotSet_IsClientM8733 = False
            End If
            bCondition = Not winProps.CF_IsClientM8733
        End If
        ' Reached only when the first alternative failed; bCondition is recomputed from the
        ' interior material and the client condition.
        If Not bCondition Then
            bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "Wood Inside"
            If bCondition Then
                If winProps.CFNotSet_IsClientM8733 Then
                    winProps.CF_IsClientM8733 = Me.CustomCondition("IsClientM8733", New CustomBOMValueConditionParam(lookupAttributes))
                    winProps.CFNotSet_IsClientM8733 = False
                End If
                bCondition = Not winProps.CF_IsClientM8733
            End If
        End If

        ' Examples: no toplite and not client gives "0.5". Toplite present, "Wood Inside" and not
        ' client also gives "0.5". Toplite present with PVC gives nothing from this rule.
        If bCondition Then
            sValue = "0.5"
            sReturnValue = sValue
            Me.AddHistoryLogEntryStandardValueRule(72765, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "0.5")
        End If


        oRule.SetMainProperties(72766, 0, 956, 0, 0, 0)

        ' Rule 72766 is (interior "PVC Capped Inside" and toplite present) or client. The client
        ' condition alone is enough for "0.75".
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside"
        If bCondition Then
            If winProps.CFNotSet_IsToplitePresent Then
                winProps.CF_IsToplitePresent = Me.CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(lookupAttributes))
                winProps.CFNotSet_IsToplitePresent = False
            End If
            bCondition = winProps.CF_IsToplitePresent
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientM8733 Then
                winProps.CF_IsClientM8733 = Me.CustomCondition("IsClientM8733", New CustomBOMValueConditionParam(lookupAttributes))
                winProps.CFNotSet_IsClientM8733 = False
            End If
            bCondition = winProps.CF_IsClientM8733
        End If

        ' The two rules never both fire. 72765 needs client false, and with client false 72766
        ' needs PVC and a toplite, which fails both alternatives of 72765.
        If bCondition Then
            sValue = "0.75"
            sReturnValue = sValue
            Me.AddHistoryLogEntryStandardValueRule(72766, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "0.75")
        End If

        ' Empty when neither rule fires, for example not client, toplite present and an interior
        ' that is neither "Wood Inside" nor "PVC Capped Inside".
        GetWindowInstructionValue_Case956 = sReturnValue
    End Function


    Private Function GetWindowInstructionValue_Case1063(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' The result depends on AssemblyID. 216 and 217 start from frame width, 214 and 215 from
        ' frame height, and any other ID returns the empty string.
        Dim sReturnValue As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow ' This SourceObject is an alias of SourceWindow
        Dim oVSAWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp


        ' Unique Window Info
        Dim winProps As WindowInfo_WNAIV1063 = New WindowInfo_WNAIV1063(oWindow)

        Dim lookupAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The two ID tests are disjoint, so at most one of these helpers runs.
        If (AssemblyID = 217 OrElse AssemblyID = 216) Then
            sReturnValue = GetWindowInstructionValue_Case1063_R82478(AssemblyID, InstructionID, sReturnValue, oRule, winProps, lookupAttributes)
        End If

        If (AssemblyID = 215 OrElse AssemblyID = 214) Then
            sReturnValue = GetWindowInstructionValue_Case1063_R82477(AssemblyID, InstructionID, sReturnValue, oRule, winProps, lookupAttributes)
        End If


        ' When a series 18 window has an aluminum luma extension, rule 84326 recomputes the value
        ' from the raw dimension. Its helpers reassign rc first, so the result from the rule above
        ' is discarded.
        oRule.SetMainProperties(84326, 0, 0, 0, 0, 0)

        If ((winProps.iSeriesID = 18) AndAlso _
   CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaExtensionMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_LumaExtensionMaterialAnswer, RuleSections.Frame, "Frame", "Luma Extension Material")) = "Aluminum") Then

            sReturnValue = GetWindowInstructionValue_Case1063_R84326(AssemblyID, InstructionID, sReturnValue, oRule, winProps, lookupAttributes)
        End If


        GetWindowInstructionValue_Case1063 = sReturnValue
    End Function


    ''' <summary>
    ''' Starts from frame width, then applies at most one deduction chosen by AssemblyID and the
    ''' AcI1062Cregular custom condition. Example with width 36: 217 and the condition true gives
    ''' 33.4375, 217 and false gives 34.5, 216 and true gives 34.9375, 216 and false leaves 36.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1063_R82478(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1063, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        ' These two Singles receive the parsed running value and the parsed deduction in each
        ' subtraction block.
        Dim fcvalorig As Single = 0 : Dim fcvalnew As Single = 0
        Dim bCondition As Boolean
        If True Then
            ' The dimension arrives as text and is logged as a virtual-function rule together with
            ' the dimension name.
            sValue = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82475, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "Get Dimension Value (Window)", New String() {"Frame Width"})
        End If
        ' 216 with the condition true subtracts 1.0625. The custom condition is only looked up
        ' when the AssemblyID test passes.
        bCondition = (AssemblyID = 216)
        If bCondition Then
            If winProps.CFNotSet_AcI1062Cregular Then
                winProps.CF_AcI1062Cregular = Me.CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            bCondition = winProps.CF_AcI1062Cregular
        End If
        If bCondition Then
            sValue = "1.0625"
            ' When both texts read as Single, the difference replaces rc. When only the deduction
            ' fails to read, rc becomes the deduction text. When rc fails to read and is empty, rc
            ' becomes the error text formatted from m_sError with the rule number and "subtract
            ' from". A non-empty unreadable rc is left as it is. The history entry is written in
            ' all these cases.
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "82479", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(82479, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "1.0625")
        End If
        ' 217 with the condition true subtracts 2.5625.
        bCondition = (AssemblyID = 217)
        If bCondition Then
            If winProps.CFNotSet_AcI1062Cregular Then
                winProps.CF_AcI1062Cregular = Me.CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            bCondition = winProps.CF_AcI1062Cregular
        End If
        If bCondition Then
            sValue = "2.5625"
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "82480", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(82480, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "2.5625")
        End If
        ' 217 with the condition false subtracts 1.5, so exactly one of the two 217 deductions
        ' applies.
        bCondition = (AssemblyID = 217)
        If bCondition Then
            If winProps.CFNotSet_AcI1062Cregular Then
                winProps.CF_AcI1062Cregular = Me.CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            bCondition = Not winProps.CF_AcI1062Cregular
        End If
        If bCondition Then
            sValue = "1.5"
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "82484", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(82484, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "1.5")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Starts from frame height and applies exactly one deduction. If the condition is true it
    ''' subtracts 1 whatever the series. Otherwise it subtracts 0.6875 for series 18, 1.125 for
    ''' series 1 and 0.9375 for any other series. Example with height 60: series 1 and false gives
    ''' 58.875, and any series with true gives 59.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1063_R82477(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1063, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        Dim fcvalorig As Single = 0 : Dim fcvalnew As Single = 0
        Dim bCondition As Boolean
        If True Then
            sValue = Me.GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(82476, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "Get Dimension Value (Window)", New String() {"Frame Height"})
        End If
        ' Unlike the width helper, this evaluates the custom condition unconditionally, so it
        ' always runs for assemblies 214 and 215.
        If winProps.CFNotSet_AcI1062Cregular Then
            winProps.CF_AcI1062Cregular = Me.CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI1062Cregular = False
        End If
        bCondition = winProps.CF_AcI1062Cregular
        If bCondition Then
            sValue = "1"
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "82481", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(82481, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "1")
        End If
        ' Series 18 only; the series tests here and below are disjoint, and all three require the
        ' condition to be false.
        bCondition = (winProps.iSeriesID = 18)
        If bCondition Then
            If winProps.CFNotSet_AcI1062Cregular Then
                winProps.CF_AcI1062Cregular = Me.CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            bCondition = Not winProps.CF_AcI1062Cregular
        End If
        If bCondition Then
            sValue = "0.6875"
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "82482", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(82482, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "0.6875")
        End If
        bCondition = (winProps.iSeriesID = 1)
        If bCondition Then
            If winProps.CFNotSet_AcI1062Cregular Then
                winProps.CF_AcI1062Cregular = Me.CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            bCondition = Not winProps.CF_AcI1062Cregular
        End If
        If bCondition Then
            sValue = "1.125"
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "82503", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(82503, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "1.125")
        End If
        ' Catches every series other than 18 and 1, so each false-condition window gets exactly
        ' one height deduction.
        bCondition = ((winProps.iSeriesID <> 18) AndAlso (winProps.iSeriesID <> 1))
        If bCondition Then
            If winProps.CFNotSet_AcI1062Cregular Then
                winProps.CF_AcI1062Cregular = Me.CustomCondition("AcI1062Cregular", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            bCondition = Not winProps.CF_AcI1062Cregular
        End If
        If bCondition Then
            sValue = "0.9375"
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "82483", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(82483, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "0.9375")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Routes by AssemblyID to the height helper for 214 and 215 or the width helper for 216 and
    ''' 217. Any other ID returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1063_R84326(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1063, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        If (AssemblyID = 215 OrElse AssemblyID = 214) Then
            rc = GetWindowInstructionValue_Case1063_R84329(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        If (AssemblyID = 217 OrElse AssemblyID = 216) Then
            rc = GetWindowInstructionValue_Case1063_R84328(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Replaces the running value with frame height less 0.5 for both 214 and 215, with no custom
    ''' condition. Example: 48 becomes 47.5.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1063_R84329(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1063, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        Dim fcvalorig As Single = 0 : Dim fcvalnew As Single = 0
        If True Then
            sValue = Me.GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(84325, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "Get Dimension Value (Window)", New String() {"Frame Height"})
            sValue = "0.5"
            ' Same subtraction pattern as above. The error text, if any, carries rule number
            ' 84331.
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "84331", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(84331, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "0.5")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Replaces the running value with frame width and subtracts 1 only for assembly 217, so 216
    ''' gets the raw width. Example: 36 becomes 35 for 217 and stays 36 for 216.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1063_R84328(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1063, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        Dim fcvalorig As Single = 0 : Dim fcvalnew As Single = 0
        If True Then
            sValue = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(84327, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Variable, "Get Dimension Value (Window)", New String() {"Frame Width"})
        End If
        ' The caller only passes 216 or 217 here, so this test alone separates the two.
        If (AssemblyID = 217) Then
            sValue = "1"
            If Me.FormatAsSingle(rc, fcvalorig) Then
                If Me.FormatAsSingle(sValue, fcvalnew) Then
                    fcvalorig = fcvalorig - fcvalnew
                    rc = Me.SingleToString(fcvalorig)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, "84330", "subtract from")
            End If
            Me.AddHistoryLogEntryStandardValueRule(84330, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ArithmeticSubtract, BomHistoryTargets.Variable, "1")
        End If
        Return rc
    End Function

#End Region

End Class
