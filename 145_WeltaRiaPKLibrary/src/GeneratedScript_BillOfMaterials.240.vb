' Works out the quantity text for window bill-of-materials instructions: a running value is set,
' then fixed amounts are added to it whenever rule conditions on the window hold. The Case1008
' entry builds a shared BOMRule and a WindowInfo_WNAIV1008 for the window and sets the quantity to
' "0". For certain series it then hands the running string rc to R76477, which sends it on through
' further helpers chosen by frame, jamb, hardware and panel answers. Each helper returns the
' updated rc, so the call order fixes the order of additions and history entries.
' Call-frame-height results are cached on the winProps object that all these calls share, and each
' addition that applies is logged.
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Window Instructions"

    ''' <summary>
    ''' Adds to rc for a WindowInfo_WNAIV1026 window: 45 when any of the 6, 6.8 or 6.10
    ''' call-frame-height conditions holds, and then 60 when the 8 condition holds. Each addition is
    ''' logged under its own history number. Both additions can apply, so a starting "0" with
    ''' heights 6 and 8 both true becomes 45 and then 105.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1026_R76583(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1026, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Value holds the amount as text, so the same literal feeds both the numeric parse and the
        ' fallback assignment.
        Dim Value As String = String.Empty
        ' These are the working numbers for the add step. The code relies on FormatAsSingle
        ' filling sCurrent from rc and sAddValue from Value when it reports success.
        Dim sCurrent As Single = 0.0
        Dim sAddValue As Single = 0.0
        'Evaluate of Call Frame Height.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            ' The CFNotSet flag and the CF result on winProps form a cache. CustomCondition runs
            ' only while the flag is still set, and the result is then kept on winProps for any
            ' later helper that receives the same object.
            winProps.CF_isCallFrameHeight6 = Me.CustomCondition( _
            "isCallFrameHeight(6)", _
            New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
            )
            ' The flag is cleared only after the result has been stored, so any later read takes
            ' the stored CF value and does not evaluate the condition again.
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        ' The heights are tried in the order 6, 6.8, 6.10, and the chain stops at the first true
        ' result. The later conditions may therefore never be evaluated, and their NotSet flags
        ' can stay set.
        Dim bCallFrameHeight As Boolean = winProps.CF_isCallFrameHeight6
        If Not bCallFrameHeight Then
            ' This is the same caching step for 6.8, reached only when height 6 was false.
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = Me.CustomCondition( _
                "isCallFrameHeight(6.8)", _
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
                )
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bCallFrameHeight = winProps.CF_isCallFrameHeight68
        End If
        If Not bCallFrameHeight Then
            ' This is the same caching step for 6.10, reached only when both 6 and 6.8 were false.
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = Me.CustomCondition( _
                "isCallFrameHeight(6.10)", _
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
                )
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bCallFrameHeight = winProps.CF_isCallFrameHeight610
        End If
        ' Example: rc "0" with height 6.8 true parses to 0, adds 45 and becomes the text for 45.
        If bCallFrameHeight Then
            Value = "45"
            ' The amount is added only when rc itself parses as a number. Otherwise the
            ' non-numeric branch below decides what rc becomes.
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    ' This fallback replaces rc with the literal amount. It is reached only if the
                    ' literal in Value fails to parse.
                    rc = Value
                End If
            Else
                ' An empty rc becomes error text built from m_sError with the rule number and "add
                ' to". A non-empty rc that is not numeric, such as an earlier error message, is
                ' kept as it is, so it is not replaced by a sum.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76582", "add to")
                End If
            End If
            ' The entry is written whenever the condition held, whether or not the addition
            ' succeeded. It records the resulting rc, the rule number, AddToValue on Quantity and
            ' the literal amount.
            Call AddHistoryLogEntryStandardValueRule( _
            76582, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "45" _
            )
        End If
        'Evaluate of Call Frame Height.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            ' Height 8 is checked separately from the 6/6.8/6.10 chain, so its 60 stacks on top of
            ' the 45 when both hold.
            winProps.CF_isCallFrameHeight8 = Me.CustomCondition("isCallFrameHeight(8)", _
            New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
            )
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        If winProps.CF_isCallFrameHeight8 Then
            Value = "60"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76584", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76584, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "60" _
            )
        End If
        ' rc is passed ByVal, so the updated value reaches the caller only through this return,
        ' and each call site assigns it back.
        Return rc
    End Function
    ''' <summary>
    ''' Entry for instruction 1008. It sets the quantity to "0" and, for the listed series, adds kit
    ''' amounts through R76477 and its helpers. It returns "0" for any other series.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1008(ByVal SourceWindow As AWindow, ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32) As String
        Dim rc As String = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        ' The rule carries the window, its parent wrapping and its grille app. The same oRule
        ' object is reused by every helper, and each helper re-stamps it with SetMainProperties
        ' before reading its conditions.
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim Value As String = String.Empty
        ' winProps is created once per call and passed to every helper. Cached condition results
        ' therefore last for exactly one evaluation of this window.
        Dim winProps As New WindowInfo_WNAIV1008(oWindow)

        ' oAttributes is built from the source window and assembly. Each custom condition wraps it
        ' in a new CustomBOMValueConditionParam.
        Dim oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is the constant True, so the default "0" is always set and logged first.
        ' This gives the later add steps a numeric rc to build on.
        If True Then
            '/* 76311 
            '/* Instruction text: 
            '/* Set the quantity for each window unit to default value of '0'.
            '/*
            Value = "0"
            rc = Value
            ' This entry uses SetValueTo rather than AddToValue, because it replaces the quantity
            ' instead of adding to it.
            Call AddHistoryLogEntryStandardValueRule( _
            76311, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.SetValueTo, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "0")
        End If

        ' Only series IDs 5, 4, 2, 6, 21, 22 and 23 receive additions. For any other series the
        ' method returns the "0" set above.
        If winProps.iSeriesID = 5 _
            OrElse winProps.iSeriesID = 4 _
            OrElse winProps.iSeriesID = 2 _
            OrElse winProps.iSeriesID = 6 _
            OrElse winProps.iSeriesID = 21 _
            OrElse winProps.iSeriesID = 22 _
            OrElse winProps.iSeriesID = 23 Then
            '/* 76477 
            '/* Instruction text: 
            '/* Add the following base booked kit parts to each window unit...
            '/*
            rc = GetWindowInstructionValue_Case1008_R76477(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds 250 for heights 6, 6.8 or 6.10 and 313 for height 8, logged as 76476 and 76479. It then
    ''' passes rc on to the frame, jamb, security-bar, operating-panel and nail-fin helpers in a
    ''' fixed order.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1008_R76477(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, _
        ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1008, _
        ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        Dim Value As String = String.Empty
        Dim sCurrent As Single = 0.0
        Dim sAddValue As Single = 0.0
        'Evaluate of Call Frame Height.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            ' This is the first height check on a new winProps, so it fills the cache that R76524
            ' later reads.
            winProps.CF_isCallFrameHeight6 = Me.CustomCondition( _
            "isCallFrameHeight(6)", _
            New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
            )
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        Dim bCallFrameHeight As Boolean = winProps.CF_isCallFrameHeight6
        If Not bCallFrameHeight Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = Me.CustomCondition( _
                "isCallFrameHeight(6.8)", _
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
                )
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bCallFrameHeight = winProps.CF_isCallFrameHeight68
        End If
        If Not bCallFrameHeight Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = Me.CustomCondition( _
                "isCallFrameHeight(6.10)", _
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
                )
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bCallFrameHeight = winProps.CF_isCallFrameHeight610
        End If
        ' Example: starting from "0" with height 6 true, rc becomes 250. If height 8 is also true,
        ' adding 313 gives 563.
        If bCallFrameHeight Then
            Value = "250"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76476", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76476, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "250" _
            )
        End If
        'Evaluate of Call Frame Height.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            winProps.CF_isCallFrameHeight8 = Me.CustomCondition( _
            "isCallFrameHeight(8)", _
            New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
            )
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        ' Height 8 is tested on its own, apart from the 6/6.8/6.10 chain, so 313 can stack on top
        ' of the 250.
        If winProps.CF_isCallFrameHeight8 Then
            Value = "313"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76479", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76479, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "313" _
            )
        End If

        '/* 76481 
        '/*
        oRule.SetMainProperties(76481, 0, 0, 0, 0, 0)
        'Evaluate frame type
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
            "QV2_Frame_InteriorFrameMaterialAnswer", _
            RuleVariableTypes.Question, _
             winProps.QV2_Frame_InteriorFrameMaterialAnswer, _
           RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside" _
             OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
            "QV2_Frame_InteriorFrameMaterialAnswer", _
            RuleVariableTypes.Question, _
             winProps.QV2_Frame_InteriorFrameMaterialAnswer, _
           RuleSections.Frame, "Frame", "Interior Frame Material")) = "Aluminum Interior" Then
            ' R76481 runs when the interior frame material answer is "PVC Capped Inside" or
            ' "Aluminum Interior". Each comparison builds a new RuleVariable from the winProps
            ' answer and calls CSRuleVariableValue again.
            rc = GetWindowInstructionValue_Case1008_R76481(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '/* 76524 
        '/* Instruction text: 
        '/* Add the following if the window has a jamb width greater than 5-3/8", 6-5/8", or 7-1/4"
        '/*
        oRule.SetMainProperties(76524, 0, 0, 0, 0, 0)
        ' The parentheses group the test as (extension "8 1/4"" (Extended to Interior)" and jamb
        ' "Other") or (extension "9 1/4"" ..." and jamb "Other"). The doubled quotes inside a
        ' literal stand for one inch mark.
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
             "QV4_Frame_OtherJambExtensionWidthAnswer", _
             RuleVariableTypes.Question, _
             winProps.QV4_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)" _
   AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable( _
               "QV3_Frame_JambWidthAnswer", _
               RuleVariableTypes.Question, _
               winProps.QV3_Frame_JambWidthAnswer, _
              RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
              ) _
        OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
               "QV4_Frame_OtherJambExtensionWidthAnswer", _
               RuleVariableTypes.Question, _
               winProps.QV4_Frame_OtherJambExtensionWidthAnswer, _
              RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" _
    AndAlso (Me.CSRuleVariableValue(oRule, New RuleVariable( _
                "QV3_Frame_JambWidthAnswer", _
                RuleVariableTypes.Question, _
                winProps.QV3_Frame_JambWidthAnswer, _
               RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
               ) _
        Then
            ' The jamb-extension helper adds its call-frame-height amounts to the running rc.
            rc = GetWindowInstructionValue_Case1008_R76524(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '/* 76787 
        '/*
        oRule.SetMainProperties(76787, 0, 0, 0, 0, 0)
        ' The security-bar helper is entered only for the "Security Bar" answer. The helper itself
        ' then tests the operating-panel answer.
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
             "QV6_Hardware_SecurityBarAnswer", _
             RuleVariableTypes.Question, _
             winProps.QV6_Hardware_SecurityBarAnswer, _
            RuleSections.Frame, "Hardware", "Security Bar")) = "Security Bar" Then
            ' This passes rc through the security-bar helper, which adds 60 for left operating
            ' panels.
            rc = GetWindowInstructionValue_Case1008_R76787(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '/* 76573 
        '/* Instruction text: 
        '/* Add the following if the window has a reversible or operating panel. This part can be used in place of a lock (ADD TO value).
        '/*
        oRule.SetMainProperties(76573, 0, 0, 0, 0, 0)
        ' Any of the four right or left-and-right operating-panel answers sends rc to the
        ' lock-type helper.
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
             "QV8_UnitType_OperatingPanelExteriorViewAnswer", _
             RuleVariableTypes.Question, _
             winProps.QV8_UnitType_OperatingPanelExteriorViewAnswer, _
            RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
            OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
             "QV8_UnitType_OperatingPanelExteriorViewAnswer", _
             RuleVariableTypes.Question, _
             winProps.QV8_UnitType_OperatingPanelExteriorViewAnswer, _
            RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" _
            OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
             "QV8_UnitType_OperatingPanelExteriorViewAnswer", _
             RuleVariableTypes.Question, _
             winProps.QV8_UnitType_OperatingPanelExteriorViewAnswer, _
            RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" _
            OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
             "QV8_UnitType_OperatingPanelExteriorViewAnswer", _
             RuleVariableTypes.Question, _
             winProps.QV8_UnitType_OperatingPanelExteriorViewAnswer, _
            RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
            ' This passes rc through the lock-type helper, which can add 30, 60 and/or 80.
            rc = GetWindowInstructionValue_Case1008_R76573(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        '/* 76586 
        '/* Instruction text: 
        '/* Add the following if the window is Nailfin.
        '/*
        oRule.SetMainProperties(76586, 0, 0, 0, 0, 0)
        ' Only the exact answer "Nail Fin Only" qualifies.
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
             "QV10_Frame_BrickmouldorNailFinAnswer", _
             RuleVariableTypes.Question, _
             winProps.QV10_Frame_BrickmouldorNailFinAnswer, _
            RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" Then
            ' This passes rc through the nail-fin helper, the last step of this chain.
            rc = GetWindowInstructionValue_Case1008_R76586(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        ' The total returned here includes every addition made by this method and its helpers, in
        ' call order.
        Return rc
    End Function


    ''' <summary>
    ''' Adds 30 or 60 depending on the jamb-width answers, logged as 76480 and 76482.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1008_R76481(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1008, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim Value As String = String.Empty
        Dim sCurrent As Single = 0.0
        Dim sAddValue As Single = 0.0

        ' The rule is stamped with 76480 and 1008 before the jamb answers are read, so these
        ' lookups carry this rule's number.
        oRule.SetMainProperties(76480, 0, 1008, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so the test reads 5 3/8", or 6 5/8", or 7 1/4"
        ' standard, or ("Other" and extension 9 1/4"). A doubled quote in a literal is one inch
        ' mark.
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
           "QV3_Frame_JambWidthAnswer", _
           RuleVariableTypes.Question, _
           winProps.QV3_Frame_JambWidthAnswer, _
          RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8""" _
          OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
           "QV3_Frame_JambWidthAnswer", _
          RuleVariableTypes.Question, _
          winProps.QV3_Frame_JambWidthAnswer, _
         RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""" _
         OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
          "QV3_Frame_JambWidthAnswer", _
          RuleVariableTypes.Question, _
          winProps.QV3_Frame_JambWidthAnswer, _
         RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)" _
        OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
               "QV3_Frame_JambWidthAnswer", _
               RuleVariableTypes.Question, _
               winProps.QV3_Frame_JambWidthAnswer, _
              RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
           AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable( _
                "QV4_Frame_OtherJambExtensionWidthAnswer", _
                RuleVariableTypes.Question, _
                winProps.QV4_Frame_OtherJambExtensionWidthAnswer, _
               RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" _
         Then
            ' Example: jamb "7 1/4"" (Standard Jamb Width - No Extension)" with rc "250" becomes
            ' 280.
            Value = "30"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76480", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76480, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "30" _
            )
        End If

        ' The rule is re-stamped as 76482 so the following lookups are attributed to the second
        ' amount.
        oRule.SetMainProperties(76482, 0, 1008, 0, 0, 0)
        ' Not applies to each comparison result, and AndAlso groups before OrElse. The test is
        ' therefore (not 5 3/8", not 6 5/8", not 7 1/4" standard, and "Other") or ("Other" and
        ' extension not 9 1/4").
        If Not Me.CSRuleVariableValue(oRule, New RuleVariable( _
                "QV3_Frame_JambWidthAnswer", _
                RuleVariableTypes.Question, _
                winProps.QV3_Frame_JambWidthAnswer, _
               RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8""" _
              AndAlso Not Me.CSRuleVariableValue(oRule, New RuleVariable( _
               "QV3_Frame_JambWidthAnswer", _
              RuleVariableTypes.Question, _
              winProps.QV3_Frame_JambWidthAnswer, _
             RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""" _
              AndAlso Not Me.CSRuleVariableValue(oRule, New RuleVariable( _
               "QV3_Frame_JambWidthAnswer", _
              RuleVariableTypes.Question, _
              winProps.QV3_Frame_JambWidthAnswer, _
             RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)" _
    AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable( _
           "QV3_Frame_JambWidthAnswer", _
           RuleVariableTypes.Question, _
           winProps.QV3_Frame_JambWidthAnswer, _
          RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
 OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
    "QV3_Frame_JambWidthAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV3_Frame_JambWidthAnswer, _
   RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
AndAlso Not Me.CSRuleVariableValue(oRule, New RuleVariable( _
     "QV4_Frame_OtherJambExtensionWidthAnswer", _
     RuleVariableTypes.Question, _
     winProps.QV4_Frame_OtherJambExtensionWidthAnswer, _
    RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" _
Then

            ' Example: jamb "Other (Jamb Extension Included)" with extension "8 1/4"" (Extended to
            ' Interior)" fails the 30 test but passes this one, so 60 is added.
            Value = "60"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76482", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76482, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "60" _
            )
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Adds 45 for heights 6, 6.8 or 6.10 and 60 for height 8, logged as 76523 and 76525. When
    ''' called from R76477 with the same winProps, every height check here reads the cached result
    ''' and does not call CustomCondition.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1008_R76524(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1008, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim Value As String = String.Empty
        Dim sCurrent As Single = 0.0
        Dim sAddValue As Single = 0.0
        'Evaluate of Call Frame Height.
        If winProps.CFNotSet_isCallFrameHeight6 Then
            winProps.CF_isCallFrameHeight6 = Me.CustomCondition( _
            "isCallFrameHeight(6)", _
            New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
            )
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        ' The same first-true chain as R76477 ensures the same conditions are consulted, so the
        ' cache always covers them here.
        Dim bCallFrameHeight As Boolean = winProps.CF_isCallFrameHeight6
        If Not bCallFrameHeight Then
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = Me.CustomCondition( _
                "isCallFrameHeight(6.8)", _
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
                )
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bCallFrameHeight = winProps.CF_isCallFrameHeight68
        End If
        If Not bCallFrameHeight Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = Me.CustomCondition( _
                "isCallFrameHeight(6.10)", _
                New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
                )
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bCallFrameHeight = winProps.CF_isCallFrameHeight610
        End If
        ' Example: rc "250" with height 6 true becomes 295.
        If bCallFrameHeight Then
            Value = "45"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76523", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76523, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "45" _
            )
        End If
        'Evaluate of Call Frame Height.
        If winProps.CFNotSet_isCallFrameHeight8 Then
            winProps.CF_isCallFrameHeight8 = Me.CustomCondition("isCallFrameHeight(8)", _
            New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes) _
            )
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        ' Example: rc "563" with heights 6 and 8 true becomes 608 after the 45, then 668 after
        ' this 60.
        If winProps.CF_isCallFrameHeight8 Then
            Value = "60"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76525", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76525, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "60" _
            )
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Adds 60 when the operating-panel answer is a left panel, a left panel in the 3LITE view, or
    ''' "Center Panel Operating Left". It is logged as 76786.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1008_R76787(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1008, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim Value As String = String.Empty
        Dim sCurrent As Single = 0.0
        Dim sAddValue As Single = 0.0

        ' The rule is stamped with 76786 so the panel lookups below are tied to this rule number.
        oRule.SetMainProperties(76786, 0, 1008, 0, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
                "QV8_UnitType_OperatingPanelExteriorViewAnswer", _
                RuleVariableTypes.Question, _
                winProps.QV8_UnitType_OperatingPanelExteriorViewAnswer, _
               RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
               OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
                "QV8_UnitType_OperatingPanelExteriorViewAnswer", _
                RuleVariableTypes.Question, _
                winProps.QV8_UnitType_OperatingPanelExteriorViewAnswer, _
               RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" _
               OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
                "QV8_UnitType_OperatingPanelExteriorViewAnswer", _
                RuleVariableTypes.Question, _
                winProps.QV8_UnitType_OperatingPanelExteriorViewAnswer, _
               RuleSections.Frame, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" _
           Then
            ' Example: rc "250" becomes 310.
            Value = "60"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76786", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76786, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "60" _
            )
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Makes three separate lock-type checks: 30 for the two Standard backplates, 60 for the Level
    ''' 40 handles or Mortise One Point, and 80 for Mortise Two Point. Each check is logged under
    ''' its own number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1008_R76573(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1008, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim Value As String = String.Empty
        Dim sCurrent As Single = 0.0
        Dim sAddValue As Single = 0.0

        ' Each check re-stamps the shared rule before reading the lock answer, so each lookup
        ' carries the number of its own block.
        oRule.SetMainProperties(76572, 0, 1008, 0, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
                     "QV9_Hardware_LockTypeAnswer", _
                     RuleVariableTypes.Question, _
                     winProps.QV9_Hardware_LockTypeAnswer, _
                    RuleSections.Frame, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" _
          OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
                     "QV9_Hardware_LockTypeAnswer", _
                     RuleVariableTypes.Question, _
                     winProps.QV9_Hardware_LockTypeAnswer, _
                    RuleSections.Frame, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" _
        Then
            ' Example: "Standard w/ Regular Backplate" with rc "250" gives 280.
            Value = "30"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76572", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76572, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "30" _
            )
        End If

        ' Each block reads the lock answer again and tests it against its own literals.
        oRule.SetMainProperties(76574, 0, 1008, 0, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
                    "QV9_Hardware_LockTypeAnswer", _
                    RuleVariableTypes.Question, _
                    winProps.QV9_Hardware_LockTypeAnswer, _
                   RuleSections.Frame, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate" _
         OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
                    "QV9_Hardware_LockTypeAnswer", _
                    RuleVariableTypes.Question, _
                    winProps.QV9_Hardware_LockTypeAnswer, _
                   RuleSections.Frame, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" _
         OrElse Me.CSRuleVariableValue(oRule, New RuleVariable( _
                    "QV9_Hardware_LockTypeAnswer", _
                    RuleVariableTypes.Question, _
                    winProps.QV9_Hardware_LockTypeAnswer, _
                   RuleSections.Frame, "Hardware", "Lock Type")) = "Mortise One Point" _
       Then
            ' Example: "Mortise One Point" with rc "250" gives 310.
            Value = "60"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76574", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76574, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "60" _
            )
        End If

        ' Only the exact answer "Mortise Two Point" adds the largest amount.
        oRule.SetMainProperties(76575, 0, 1008, 0, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable( _
                    "QV9_Hardware_LockTypeAnswer", _
                    RuleVariableTypes.Question, _
                    winProps.QV9_Hardware_LockTypeAnswer, _
                   RuleSections.Frame, "Hardware", "Lock Type")) = "Mortise Two Point" _
            Then
            ' Example: rc "250" becomes 330.
            Value = "80"
            If Me.FormatAsSingle(rc, sCurrent) Then
                If Me.FormatAsSingle(Value, sAddValue) Then
                    sCurrent += sAddValue
                    rc = Me.SingleToString(sCurrent)
                Else
                    rc = Value
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76575", "add to")
                End If
            End If
            Call AddHistoryLogEntryStandardValueRule( _
            76575, _
            rc, _
            AssemblyID, _
            InstructionID, _
            -1, _
            -1, _
            NonCS_BillOfMaterials.BomHistoryActions.AddToValue, _
            NonCS_BillOfMaterials.BomHistoryTargets.Quantity, _
            "80" _
            )
        End If

        ' The returned rc carries whichever lock amounts applied.
        Return rc
    End Function


#End Region    '/* Window Instructions #158 

End Class
