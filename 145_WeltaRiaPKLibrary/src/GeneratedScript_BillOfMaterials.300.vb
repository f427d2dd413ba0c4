' Works out bill-of-materials instruction values for single windows, one Private function per case
' number, each returning its value as a String. Each top-level case function takes the window,
' builds a BOMRule bound to that window, its ParentWrapping and its Grilleapp, and wraps the
' window in the case's WindowInfo type. It then runs its rules in order and lets later rules
' overwrite earlier ones. Helpers named with an _R suffix take the running value as rc, change it
' only when their own test passes, and hand it back. Every rule that fires records a history entry
' with its rule number, so the log follows the order in which the value was built.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Case Methods"
    ''' <summary>
    ''' Changes the value only for windows whose DV3_FrameHeightValue is exactly 81.0 or 81.5; for
    ''' any other height, rc comes back as it came in. Both tests are exact Single comparisons, so a
    ''' height of 81.25 or 81.49 takes neither path. When a height matches, R90041 gets all the
    ''' caller's arguments unchanged and decides the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case804_R90037(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV804, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'CASE: 90037
        'Alias: R90037C804
        If winProps.DV3_FrameHeightValue = 81.0F _
        OrElse winProps.DV3_FrameHeightValue = 81.5F Then
            ' R90041 replaces rc only on a matching door model and otherwise returns it unchanged,
            ' so no value is lost on this path.
            rc = GetWindowInstructionValue_Case804_R90041(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "4" when the window's Garden / Door Model answer equals one of four literal model
    ''' names. For any other answer, including an empty one, rc passes through untouched. sValue is
    ''' only a staging copy of the literal before it reaches rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case804_R90041(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV804, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'CASE: 90041
        'Alias: R90041C804
        Dim sValue As String = String.Empty

        ' Sets the rule's main properties to 90036 and case 804 before CSRuleVariableValue is
        ' called, so the variable lookups below run under that rule context.
        oRule.SetMainProperties(90036, 0, 804, 0, 0, 0)
        ' Each OrElse operand builds a fresh RuleVariable for the same answer and calls
        ' CSRuleVariableValue again. OrElse stops at the first match, so a window answering the
        ' second name triggers two lookups, and one answering none triggers all four. The literals
        ' must match the returned text exactly, because String equality here is case-sensitive and
        ' whitespace-sensitive.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Window, winProps.QV2_Garden_DoorModelAnswer, Nothing, "Garden", "Door Model")) = "Eclispe" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Window, winProps.QV2_Garden_DoorModelAnswer, Nothing, "Garden", "Door Model")) = "Pro" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Window, winProps.QV2_Garden_DoorModelAnswer, Nothing, "Garden", "Door Model")) = "Extra" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Window, winProps.QV2_Garden_DoorModelAnswer, Nothing, "Garden", "Door Model")) = "Select" Then
            sValue = "4"
            rc = sValue
            ' The entry is written only when the rule fires, with the literal "4" as its recorded
            ' argument. A window that falls through leaves no entry from this rule.
            AddHistoryLogEntryStandardValueRule(90036, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns a number chosen by the window's Frame / Brickmould or Nail Fin answer: "0" by
    ''' default, "2.125" for five of the listed answers and "2.625" for two others. The three rules
    ''' run in order over the shared flag e0, and each firing rule overwrites sValue. Because the
    ''' two answer lists share no entry, at most one of the later rules fires. For example, "Wood
    ''' Brickmould, 1 1/2""" gives "2.125", and an unlisted answer keeps "0".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1129(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 32980
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        ' mTarget is dereferenced here, so SourceWindow must not be Nothing. The earlier Nothing
        ' assignments are replaced at once.
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        ' oRule bundles the window, its wrapping and its grille app so that later
        ' CSRuleVariableValue calls can reach the window's context through one object.
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        ' e0 starts True, so the first rule always fires. From then on it holds only the result of
        ' the latest test.
        Dim e0 As Boolean = True
        Dim winProps As New WindowInfo_WNAIV1129(mTarget)
        ' value = 0
        'VSS:BEGIN RULE: Assign 0 to 1129 90103
        If e0 Then
            ' This is the fallback result. It is logged under rule 90103 on every call, even when
            ' a later rule replaces it.
            result = "0"
            sValue = result
            AddHistoryLogEntryStandardValueRule(90103, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "0")
        End If
        'VSS:END RULE: Assign 0 to 1129 90103
        oRule.SetMainProperties(90104, 0, 1129, 0, 0, 0)
        ' e0 is reassigned here rather than combined with the earlier value, so this test alone
        ' decides rule 90104. The doubled quotes inside each literal are VB's escape for one
        ' inch-mark character at the end of the answer text.
        e0 = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Window, winProps.QV2_Frame_BrickmouldorNailFinAnswer, Nothing, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2""" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Window, winProps.QV2_Frame_BrickmouldorNailFinAnswer, Nothing, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2""" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Window, winProps.QV2_Frame_BrickmouldorNailFinAnswer, Nothing, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Window, winProps.QV2_Frame_BrickmouldorNailFinAnswer, Nothing, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Window, winProps.QV2_Frame_BrickmouldorNailFinAnswer, Nothing, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4"""
        ' value = 2.125
        'VSS:BEGIN RULE: Assign 2.125 to 1129 90104
        If e0 Then
            result = "2.125"
            sValue = result
            AddHistoryLogEntryStandardValueRule(90104, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "2.125")
        End If
        'VSS:END RULE: Assign 2.125 to 1129 90104
        oRule.SetMainProperties(90105, 0, 1129, 0, 0, 0)
        ' This second reassignment of e0 decides rule 90105 by itself. If it matches, "2.625"
        ' overwrites whatever rule 90104 produced, so the order of these blocks matters.
        e0 = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Window, winProps.QV2_Frame_BrickmouldorNailFinAnswer, Nothing, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould" _
        OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Window, winProps.QV2_Frame_BrickmouldorNailFinAnswer, Nothing, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2"""
        ' value = 2.625
        'VSS:BEGIN RULE: Assign 2.625 to 1129 90105
        If e0 Then
            result = "2.625"
            sValue = result
            AddHistoryLogEntryStandardValueRule(90105, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "2.625")
        End If
        'VSS:END RULE: Assign 2.625 to 1129 90105

        Return sValue
    End Function

    ''' <summary>
    ''' For a window in series 1, returns the frame width reduced through
    ''' DecreaseWindowDimensionValue with the amount "3.0625". For any other series, nothing fires
    ''' and the empty string from the declaration is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case760(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 21295
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        Dim e0 As Boolean = True
        Dim winProps As New WindowInfo_WNAIV760(mTarget)
        ' oAttributes carries the source window and the assembly number into the dimension
        ' routines below. It is built before the series test so that the rule branch can use it.
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' value = GOSUB DecreaseWindowDimensionValue
        'VSS:BEGIN RULE: Decrease Dimension Value (Window) 760 67269
        If winProps.iSeriesID = 1 Then
            ' Width name and amount are passed as text, and the routine returns the finished value
            ' as a string. No arithmetic is done here.
            result = DecreaseWindowDimensionValue(oAttributes, "Frame Width", "3.0625")
            sValue = result
            ' A virtual-function history entry records the rule number, the resulting value, the
            ' routine's display name and both of its text arguments.
            AddHistoryLogEntryVirtualFunctionRule(67269, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "Decrease Dimension Value (Window)", "Frame Width", "3.0625")
        End If
        'VSS:END RULE: Decrease Dimension Value (Window) 760 67269
        Return sValue
    End Function

    ''' <summary>
    ''' Asks the custom routine "SliderGetCallHeightCode" for the value. No condition applies,
    ''' because e0 is fixed at True, so every call runs the routine once and logs it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case831(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 37086
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim e0 As Boolean = True
        ' Value = Custom BOM GetSliderCallHeight
        'VSS:BEGIN RULE: SliderGetCallHeightCode 831 69176
        If e0 Then
            ' CustomBOMValue selects the routine by its name string, so the literal must match a
            ' registered custom routine name. The parameter object wraps oAttributes, which gives
            ' the routine the window and the assembly number.
            result = CustomBOMValue("SliderGetCallHeightCode", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = result
            AddHistoryLogEntryCustomFunctionRule(69176, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "SliderGetCallHeightCode")
        End If
        'VSS:END RULE: SliderGetCallHeightCode 831 69176
        Return sValue
    End Function

    ''' <summary>
    ''' Works like the height-code case, but runs the "SliderGetCallHeightShort" routine and logs it
    ''' under rule 70403. The call is unconditional.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case881(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 42230
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim e0 As Boolean = True
        ' Value = Custom BOM GetSliderCallHeight
        'VSS:BEGIN RULE: SliderGetCallHeightShort 881 70403
        If e0 Then
            ' Only the routine name and rule number differ from the neighbouring slider cases.
            ' Whatever string the routine returns is passed back unchanged.
            result = CustomBOMValue("SliderGetCallHeightShort", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = result
            AddHistoryLogEntryCustomFunctionRule(70403, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "SliderGetCallHeightShort")
        End If
        'VSS:END RULE: SliderGetCallHeightShort 881 70403
        Return sValue
    End Function

    ''' <summary>
    ''' Runs the custom routine "SliderGetCallWidthCode" unconditionally and returns its string as
    ''' the case value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case830(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 41031
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim e0 As Boolean = True
        ' Value = Custom BOM GetSliderCallWidth
        'VSS:BEGIN RULE: SliderGetCallWidthCode 830 69175
        If e0 Then
            ' The routine sees the window only through the CustomBOMValueParam built around
            ' oAttributes.
            result = CustomBOMValue("SliderGetCallWidthCode", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = result
            AddHistoryLogEntryCustomFunctionRule(69175, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "SliderGetCallWidthCode")
        End If
        'VSS:END RULE: SliderGetCallWidthCode 830 69175
        Return sValue
    End Function

    ''' <summary>
    ''' Runs the custom routine "SliderGetCallWidthShort" unconditionally and returns its string,
    ''' logged under rule 70404.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case882(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 42231
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim e0 As Boolean = True
        ' Value = Custom BOM GetSliderCallWidth
        'VSS:BEGIN RULE: SliderGetCallWidthShort 882 70404
        If e0 Then
            ' The name passed here and the name in the history entry must agree, so that the log
            ' points to the routine that actually ran.
            result = CustomBOMValue("SliderGetCallWidthShort", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
            sValue = result
            AddHistoryLogEntryCustomFunctionRule(70404, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "SliderGetCallWidthShort")
        End If
        'VSS:END RULE: SliderGetCallWidthShort 882 70404
        Return sValue
    End Function

    ''' <summary>
    ''' Starts from the window's "Frame Width". Only for assembly 126 does it pass that value to
    ''' R66812, which takes 2.6875 off series-1 windows. For example, a width of 36 in assembly 126
    ''' on series 1 becomes 33.3125, while any other assembly gets 36 back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case739(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 20720
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        Dim e0 As Boolean = True
        Dim winProps As New WindowInfo_WNAIV739(mTarget)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' value = Get Dimension Value
        'VSS:BEGIN RULE: Get Dimension Value (Window) 739 66803
        If e0 Then
            ' The raw dimension is read and logged on every call, before any assembly-specific
            ' adjustment.
            result = GetWindowDimensionValue(oAttributes, "Frame Width")
            sValue = result
            AddHistoryLogEntryVirtualFunctionRule(66803, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "Get Dimension Value (Window)", "Frame Width")
        End If
        'VSS:END RULE: Get Dimension Value (Window) 739 66803
        If (AssemblyID = 126) Then
            ' sValue goes in as rc and comes back adjusted or untouched, so the caller needs no
            ' series test of its own.
            sValue = GetWindowInstructionValue_Case739_R66812(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Subtracts 2.6875 from rc for series-1 windows and leaves rc as it is for any other series.
    ''' dVal and dRight receive the parsed numbers; result holds the amount as text so it goes
    ''' through the same parsing as rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case739_R66812(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV739, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim result As String = String.Empty


        'CASE: 66812
        'Alias: R2.6875C739100126
        Dim dVal As Single = 0
        Dim dRight As Single = 0

        ' The series test wraps both the subtraction and its history entry, so a window outside
        ' series 1 leaves no entry from this rule.
        If winProps.iSeriesID = 1 Then
            ' rc = rc - 2.6875
            'VSS:BEGIN RULE: Subtract 2.6875 from Dimension Value (Window) 739 66807
            result = "2.6875"
            ' When FormatAsSingle accepts rc, the amount is parsed too and subtracted, and the
            ' difference is turned back into text with SingleToString. If rc is not accepted but
            ' has text, it stays unchanged.
            If FormatAsSingle(rc, dVal) Then
                If FormatAsSingle(result, dRight) Then
                    dVal -= dRight
                    rc = SingleToString(dVal)
                Else
                    ' If the amount text itself is not accepted, rc takes the amount text in place
                    ' of a difference.
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc cannot be parsed, so it is replaced by the m_sError template filled
                ' with this rule number and the verb phrase. The result then carries a readable
                ' error in place of a blank.
                rc = String.Format(m_sError, "66807", "subtract from")
            End If
            ' This is logged as a VirtualFunction action rather than a set-value action, with the
            ' amount as its argument. It is written whether the subtraction succeeded, left rc
            ' alone or produced the error text.
            AddHistoryLogEntryStandardValueRule(66807, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.VirtualFunction, NonCS_BillOfMaterials.BomHistoryTargets.Window, "2.6875")
            'VSS:END RULE: Subtract 2.6875 from Dimension Value (Window) 739 66807
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Reads "Frame Width" and then adjusts it by assembly: 126 takes 0.1875 off and 129 takes 3
    ''' off, in both cases only for series-1 windows. The two tests are separate If blocks, but
    ''' AssemblyID can equal only one of them, so at most one adjustment applies. For example, a
    ''' width of 48 becomes 47.8125 in assembly 126, 45 in assembly 129, and stays 48 elsewhere.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case743(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 20796
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        Dim e0 As Boolean = True
        Dim winProps As New WindowInfo_WNAIV743(mTarget)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' value = Get Dimension Value
        'VSS:BEGIN RULE: Get Dimension Value (Window) 743 66804
        If e0 Then
            result = GetWindowDimensionValue(oAttributes, "Frame Width")
            sValue = result
            AddHistoryLogEntryVirtualFunctionRule(66804, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "Get Dimension Value (Window)", "Frame Width")
        End If
        'VSS:END RULE: Get Dimension Value (Window) 743 66804
        If (AssemblyID = 126) Then
            ' Assembly 126 path; rc is sValue from the width rule above.
            sValue = GetWindowInstructionValue_Case743_R66809(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        If (AssemblyID = 129) Then
            ' Assembly 129 path. It sees the raw width, because the 126 path cannot also have run.
            sValue = GetWindowInstructionValue_Case743_R66811(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Takes 0.1875 off rc for series-1 windows, using the same parse–subtract–format steps as the
    ''' other subtraction helpers. For example, "48" gives the text of 47.8125. For any other
    ''' series, rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case743_R66809(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV743, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim result As String = String.Empty


        'CASE: 66809
        'Alias: R0.1875C743100126
        Dim dVal As Single = 0
        Dim dRight As Single = 0

        If winProps.iSeriesID = 1 Then
            ' rc = rc - 0.1875
            'VSS:BEGIN RULE: Subtract 0.1875 from Dimension Value (Window) 743 66808
            result = "0.1875"
            ' Unparseable but non-empty rc passes through as it is. Only an empty rc is turned
            ' into an error message.
            If FormatAsSingle(rc, dVal) Then
                If FormatAsSingle(result, dRight) Then
                    dVal -= dRight
                    rc = SingleToString(dVal)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                ' The rule number in the message is 66808, the inner subtract rule, not the
                ' helper's case number 66809.
                rc = String.Format(m_sError, "66808", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(66808, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.VirtualFunction, NonCS_BillOfMaterials.BomHistoryTargets.Window, "0.1875")
            'VSS:END RULE: Subtract 0.1875 from Dimension Value (Window) 743 66808
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Takes 3 off rc for series-1 windows. For example, "48" becomes the text of 45, and "2"
    ''' becomes the text of -1, because the result is not bounded below zero.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case743_R66811(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV743, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim result As String = String.Empty


        'CASE: 66811
        'Alias: R3C743100129
        Dim dVal As Single = 0
        Dim dRight As Single = 0

        If winProps.iSeriesID = 1 Then
            ' rc = rc - 3
            'VSS:BEGIN RULE: Subtract 3 from Dimension Value (Window) 743 66810
            result = "3"
            ' The amount "3" is parsed like any other amount, so the difference is computed in
            ' Single precision before it is formatted.
            If FormatAsSingle(rc, dVal) Then
                If FormatAsSingle(result, dRight) Then
                    dVal -= dRight
                    rc = SingleToString(dVal)
                Else
                    rc = result
                End If
            ElseIf rc.Length = 0 Then
                ' The error text names rule 66810, so it matches the history entry written just
                ' below.
                rc = String.Format(m_sError, "66810", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(66810, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.VirtualFunction, NonCS_BillOfMaterials.BomHistoryTargets.Window, "3")
            'VSS:END RULE: Subtract 3 from Dimension Value (Window) 743 66810
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Returns a value only for series-1 windows, and R67266 computes it from "Frame Height". For
    ''' any other series, the empty sValue is returned and no rule is logged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case744(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 20836
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim e0 As Boolean = True
        Dim winProps As New WindowInfo_WNAIV744(mTarget)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The series test sits here, so R67266 itself runs its subtraction without checking the
        ' series again.
        If winProps.iSeriesID = 1 Then
            sValue = GetWindowInstructionValue_Case744_R67266(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Ignores the incoming rc, replaces it with the window's "Frame Height" and then subtracts
    ''' 0.1875. For example, a height of 60 returns the text of 59.8125. The series check is left to
    ''' the caller.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case744_R67266(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV744, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim result As String = String.Empty


        'CASE: 67266
        'Alias: R0.1875C744100126
        Dim dVal As Single = 0
        Dim dRight As Single = 0

        Dim e11 As Boolean = True
        ' rc = Get Window Dimension "Frame Height"
        'VSS:BEGIN RULE: Get Dimension Value (Window) 744 66805
        If e11 Then
            ' e11 is always True, so the height is always fetched and logged, and rc is
            ' overwritten before the subtraction uses it.
            result = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = result
            AddHistoryLogEntryVirtualFunctionRule(66805, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "Get Dimension Value (Window)", "Frame Height")
        End If
        'VSS:END RULE: Get Dimension Value (Window) 744 66805
        ' rc = rc - 0.1875
        'VSS:BEGIN RULE: Subtract 0.1875 from Dimension Value (Window) 744 66818
        result = "0.1875"
        ' If the fetched height is not accepted by FormatAsSingle but has text, it is returned
        ' unchanged. An empty height is turned into the rule-66818 error text.
        If FormatAsSingle(rc, dVal) Then
            If FormatAsSingle(result, dRight) Then
                dVal -= dRight
                rc = SingleToString(dVal)
            Else
                rc = result
            End If
        ElseIf rc.Length = 0 Then
            rc = String.Format(m_sError, "66818", "subtract from")
        End If
        ' Logged on every call, whether the subtraction happened or not.
        AddHistoryLogEntryStandardValueRule(66818, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.VirtualFunction, NonCS_BillOfMaterials.BomHistoryTargets.Window, "0.1875")
        'VSS:END RULE: Subtract 0.1875 from Dimension Value (Window) 744 66818
        Return rc
    End Function

    ''' <summary>
    ''' Returns a value only for series-1 windows and builds it in R67267. Windows in other series
    ''' get the empty string and no history entries.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case740(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 20755
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim e0 As Boolean = True
        Dim winProps As New WindowInfo_WNAIV740(mTarget)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' sValue is still empty here. The helper sets rc itself and does not rely on what is
        ' passed in.
        If winProps.iSeriesID = 1 Then
            sValue = GetWindowInstructionValue_Case740_R67267(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Loads "Frame Height" into rc and logs it, then, for series 1, replaces it with the result of
    ''' DecreaseWindowDimensionValue with "2.5". Each step is logged under its own rule number. The
    ''' plain height survives only when the series test fails, which cannot happen through Case740,
    ''' since that case calls this helper only for series 1.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case740_R67267(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV740, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim result As String = String.Empty
        'CASE: 67267
        'Alias: R2.5C740100126
        Dim e0 As Boolean = True
        ' tempValue = Get Window Dimension Value "Frame Height"
        'VSS:BEGIN RULE: Get Dimension Value (Window) 740 66806
        ' rc = store tempValue
        If e0 Then
            ' The fetched height becomes rc at once. If the later rule fires, it overwrites this
            ' value rather than subtracting from it.
            result = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = result
            AddHistoryLogEntryVirtualFunctionRule(66806, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "Get Dimension Value (Window)", "Frame Height")
        End If
        'VSS:END RULE: Get Dimension Value (Window) 740 66806
        If winProps.iSeriesID = 1 Then
            ' rc = Decrease Window Dimension "Frame Height" "2.5"
            'VSS:BEGIN RULE: Decrease Dimension Value (Window) 740 67264
            result = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "2.5")
            ' DecreaseWindowDimensionValue reads the dimension again by name from oAttributes, so
            ' its result does not depend on the rc fetched above.
            rc = result
            AddHistoryLogEntryVirtualFunctionRule(67264, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "Decrease Dimension Value (Window)", "Frame Height", "2.5")
            'VSS:END RULE: Decrease Dimension Value (Window) 740 67264
        End If
        ' Returns the decreased height for series 1, or the plain height if the decrease rule did
        ' not fire.
        Return rc
    End Function

    ''' <summary>
    ''' For series-1 windows, returns "Frame Height" decreased through DecreaseWindowDimensionValue
    ''' with the amount "6". Any other series gets the empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case763(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mTarget As WeltaRia.AWindow
        Dim mWrapping As WeltaRia.MIREVELWrapping
        Dim mApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim sValue As String = String.Empty

        'CASE: 22003
        mTarget = SourceWindow
        mWrapping = Nothing
        mApp = Nothing
        mWrapping = mTarget.ParentWrapping
        mApp = mTarget.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = mTarget
        oRule.Wrapping = mWrapping
        oRule.GrilleApp = mApp

        Dim result As String = String.Empty
        Dim e0 As Boolean = True
        Dim winProps As New WindowInfo_WNAIV763(mTarget)
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' value = GOSUB DecreaseWindowDimensionValue
        'VSS:BEGIN RULE: Decrease Dimension Value (Window) 763 67270
        If winProps.iSeriesID = 1 Then
            ' The dimension name and amount are text arguments. The same pair is repeated in the
            ' history entry below, so a change to one needs the same change in the other.
            result = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "6")
            sValue = result
            AddHistoryLogEntryVirtualFunctionRule(67270, sValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.SetVariableOrPropertyValue, NonCS_BillOfMaterials.BomHistoryTargets.Window, "Decrease Dimension Value (Window)", "Frame Height", "6")
        End If
        'VSS:END RULE: Decrease Dimension Value (Window) 763 67270
        Return sValue
    End Function


#End Region

End Class
