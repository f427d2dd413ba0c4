' Computes bill-of-materials instruction values for two window cases by chaining rule methods,
' each of which either branches on a questionnaire answer or a series or product type, or adds
' fixed amounts to the running string result rc. Each rule method receives rc, may add constants
' to it, logs a history entry for each step it applies, and returns rc to its caller, so the final
' value is the sum along the path taken. Custom conditions are cached on the window info object: a
' CFNotSet_ flag guards each CF_ field, and because the shown code only ever clears that flag,
' each condition is computed at most once per object. Later blocks and later rule methods reuse
' the cached result. Case1027 is the entry point: it builds the rule context and seeds rc with 0.
' The Case1013 methods take an already built context and rc from their caller.
Imports System
Imports ZALDETIA.Foundation.Core
Imports ZALDETIA.Foundation.Core.ClassExtensions
Imports WeltaRia.BusinessObjects

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Window"

    Private Function GetWindowInstructionValue_Case1013_R76631(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1013, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        ' oRule is switched to each rule's ID with SetMainProperties before that rule's variables
        ' are read, so the two color tests run under different rule IDs.
        oRule.SetMainProperties(76632)
        ' These are exact, case-sensitive string comparisons. The base color is matched against
        ' "Cream White #137" and the frame color against "Cream White (#137)", so each literal
        ' must match its answer character for character. R76632 runs only when neither color is
        ' Cream White.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) <> "Cream White #137" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) <> "Cream White (#137)") = True Then
            rc = GetWindowInstructionValue_Case1013_R76632(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(76637)
        ' As written, this test is the De Morgan complement of the one above. For stable answers,
        ' rc therefore passes through exactly one of R76632 and R76637.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" Then
            rc = GetWindowInstructionValue_Case1013_R76637(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Applies two either/or pairs against the 84 thresholds: value 475 picks 60 or 300, then value
    ''' 476 picks 90 or 360. Worked example: with rc "0", the 475 test true and the 476 test false,
    ''' rc goes 0+60 = 60, then 60+360 = 420. The possible additions are 150, 390, 420 or 660.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1013_R76632(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1013, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sOperand As String = String.Empty
        Dim fTotal As Single = 0.0
        Dim fValue As Single = 0.0

        'add to 60
        If winProps.CFNotSet_IsInstValue47584 Then
            ' The custom condition is evaluated once and stored in winProps. Clearing the NotSet
            ' flag makes every later check of this threshold, here or in another rule method using
            ' the same winProps, reuse the stored result.
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        ' When the condition holds, this step adds 60. When it fails, the complementary block
        ' below adds 300 instead.
        If winProps.CF_IsInstValue47584 Then
            sOperand = "60"
            ' Add pattern: FormatAsSingle parses rc into fTotal. If that works, the operand is
            ' parsed and added, and the sum is written back as a string. If rc does not parse and
            ' is empty, rc becomes error text. If rc is non-empty but not numeric, such as earlier
            ' error text, rc is left unchanged, so the error survives all later additions.
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    ' If the operand itself does not parse, rc is replaced by the operand text
                    ' rather than summed.
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                ' The error text is built from the m_sError format, this step's rule ID and the
                ' action name "add to".
                rc = String.Format(m_sError, "76630", "add to")
            End If
            ' The history entry is written whenever the condition holds. That includes the cases
            ' where rc was left unchanged or holds error text. The operand is recorded alongside
            ' the resulting rc.
            AddHistoryLogEntryStandardValueRule(76630, rc, AssemblyID, InstructionID, , , , , "60")
        End If

        'add to 300
        If winProps.CFNotSet_IsInstValue47584 Then
            ' The flag was already cleared above, so this reuses the cached result. The guard is
            ' repeated so that each block is self-contained.
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        ' This is the negation of the 60 step's condition on the same cached value, so exactly one
        ' of 60 and 300 is added.
        If Not winProps.CF_IsInstValue47584 Then
            sOperand = "300"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76633", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76633, rc, AssemblyID, InstructionID, , , , , "300")
        End If

        'add to 90
        If winProps.CFNotSet_IsInstValue47684 Then
            ' This is a separate cache field for the 476 threshold, evaluated on first use.
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        ' This step adds 90 when the 476 condition holds, with the same parse and error handling
        ' as the 60 step.
        If winProps.CF_IsInstValue47684 Then
            sOperand = "90"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76634", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76634, rc, AssemblyID, InstructionID, , , , , "90")
        End If

        'add to 360
        If winProps.CFNotSet_IsInstValue47684 Then
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        ' This is the complement of the 90 step, so exactly one of 90 and 360 is added.
        If Not winProps.CF_IsInstValue47684 Then
            sOperand = "360"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76635", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76635, rc, AssemblyID, InstructionID, , , , , "360")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Mirrors R76632 with the same amounts, but uses the 85.75 thresholds. Those thresholds are
    ''' cached in their own fields, so their results never overwrite the 84 results on the same
    ''' winProps.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1013_R76637(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1013, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sOperand As String = String.Empty
        Dim fTotal As Single = 0.0
        Dim fValue As Single = 0.0

        'add to 60
        If winProps.CFNotSet_IsInstValue4758575 Then
            ' This uses the 85.75 cache pair, which is independent of the 84 pair used by R76632
            ' and R76643.
            winProps.CF_IsInstValue4758575 = CustomCondition("IsInstValue475<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4758575 = False
        End If
        If winProps.CF_IsInstValue4758575 Then
            sOperand = "60"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76638", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76638, rc, AssemblyID, InstructionID, , , , , "60")
        End If

        'add to 300
        If winProps.CFNotSet_IsInstValue4758575 Then
            winProps.CF_IsInstValue4758575 = CustomCondition("IsInstValue475<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4758575 = False
        End If
        ' This is the complement of the 60 step, so exactly one of 60 and 300 is added for this
        ' threshold.
        If Not winProps.CF_IsInstValue4758575 Then
            sOperand = "300"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76636", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76636, rc, AssemblyID, InstructionID, , , , , "300")
        End If

        'add to 90
        If winProps.CFNotSet_IsInstValue4768575 Then
            ' This is the 476 threshold at 85.75, again with its own cache pair.
            winProps.CF_IsInstValue4768575 = CustomCondition("IsInstValue476<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4768575 = False
        End If
        If winProps.CF_IsInstValue4768575 Then
            sOperand = "90"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76640", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76640, rc, AssemblyID, InstructionID, , , , , "90")
        End If

        'add to 360
        If winProps.CFNotSet_IsInstValue4768575 Then
            winProps.CF_IsInstValue4768575 = CustomCondition("IsInstValue476<=85.75", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue4768575 = False
        End If
        ' This is the complement of the 90 step, so exactly one of 90 and 360 is added.
        If Not winProps.CF_IsInstValue4768575 Then
            sOperand = "360"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76641", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76641, rc, AssemblyID, InstructionID, , , , , "360")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Applies two either/or pairs on the 84 thresholds: 120 or 300 for value 475, then 180 or 360
    ''' for value 476. The totals are 300 when both hold, 480 when exactly one holds (120+360 or
    ''' 300+180), and 660 when neither holds.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1013_R76643(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1013, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sOperand As String = String.Empty
        Dim fTotal As Single = 0.0
        Dim fValue As Single = 0.0

        'add to 120
        If winProps.CFNotSet_IsInstValue47584 Then
            ' This shares its cache fields with R76632. If that method already ran on the same
            ' winProps, no new evaluation happens here.
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        If winProps.CF_IsInstValue47584 Then
            sOperand = "120"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76642", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76642, rc, AssemblyID, InstructionID, , , , , "120")
        End If

        'add to 300
        If winProps.CFNotSet_IsInstValue47584 Then
            winProps.CF_IsInstValue47584 = CustomCondition("IsInstValue475<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47584 = False
        End If
        ' This is the complement of the 120 step, so exactly one of 120 and 300 is added.
        If Not winProps.CF_IsInstValue47584 Then
            sOperand = "300"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76644", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76644, rc, AssemblyID, InstructionID, , , , , "300")
        End If

        'add to 180
        If winProps.CFNotSet_IsInstValue47684 Then
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        ' This step adds 180 when the 476 condition holds. Otherwise the next block adds 360.
        If winProps.CF_IsInstValue47684 Then
            sOperand = "180"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76645", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76645, rc, AssemblyID, InstructionID, , , , , "180")
        End If

        'add to 360
        If winProps.CFNotSet_IsInstValue47684 Then
            winProps.CF_IsInstValue47684 = CustomCondition("IsInstValue476<=84", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstValue47684 = False
        End If
        If Not winProps.CF_IsInstValue47684 Then
            sOperand = "360"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76646", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76646, rc, AssemblyID, InstructionID, , , , , "360")
        End If

        Return rc

    End Function
#End Region

#Region "Window"

    ''' <summary>
    ''' Entry point for case 1027. It builds the rule context from the source window, seeds rc, and
    ''' hands off to the brickmould rule chain.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1027(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim parentWindow As WeltaRia.AWindow

        Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim parentGrille As WeltaRia.AGrilleApp = Nothing

        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule

        Dim rc As String = String.Empty
        Dim sOperand As String = String.Empty
        Dim bCondition As Boolean

        parentWindow = SourceWindow
        parentWrapping = Nothing

        parentGrille = Nothing

        ' The wrapping and grille are taken from the window and attached to oRule below, along
        ' with the window itself.
        parentWrapping = parentWindow.ParentWrapping
        parentGrille = parentWindow.Grilleapp

        ' oRule is filled in before any rule runs. The same instance is passed down the whole
        ' chain, and each rule step changes only its main properties.
        oRule = New BOMRule
        oRule.Window = parentWindow
        oRule.Wrapping = parentWrapping
        oRule.GrilleApp = parentGrille

        ' Winfo is built once and passed to every rule method, so its cached custom conditions are
        ' shared along the chain.
        Dim Winfo As New WindowInfo_WNAIV1027(parentWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'set to 0
        bCondition = True
        ' bCondition is always True here, so rc always starts as "0". Later add steps therefore
        ' start from a numeric value rather than an empty string, which they would turn into error
        ' text.
        If bCondition Then
            sOperand = "0"

            rc = sOperand
            ' The seed is logged as a SetValue on the Width target under rule 76294.
            AddHistoryLogEntryStandardValueRule(76294, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Width, "0")
        End If

        oRule.SetMainProperties(76589)
        ' This is an exact match on "Installed Brickmould". For any other answer the chain is
        ' skipped and the method returns "0".
        bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.Answer, Winfo.QV2_Frame_BrickmouldInstallationAnswer, RuleSections.None, "Frame", "Brickmould Installation")) = "Installed Brickmould"
        If bCondition Then
            rc = GetWindowInstructionValue_Case1027_R76589(AssemblyID, InstructionID, rc, oRule, Winfo, oAttributes)
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Filters by series ID. Only IDs 2, 4, 5, 6, 19, 21, 22, 23 and 24 continue into R76675; any
    ''' other series returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1027_R76589(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1027, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            rc = GetWindowInstructionValue_Case1027_R76675(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Runs two independent tests on the same brickmould or nail fin answer. If both hold, both
    ''' rules apply in order and the second receives the first's result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1027_R76675(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1027, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        oRule.SetMainProperties(76590)
        ' The IsNullOrEmpty check comes first, and AndAlso short-circuits, so StartsWith is never
        ' called on a Nothing answer. The prefix match "PVC Brickmould" ignores case.
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC Brickmould", System.StringComparison.InvariantCultureIgnoreCase) Then
            rc = GetWindowInstructionValue_Case1027_R76590(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(76596)
        ' This is a case-insensitive substring match: "Wood Brickmould" anywhere in the answer
        ' sends rc on to R76596.
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")).IndexOf("Wood Brickmould", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            rc = GetWindowInstructionValue_Case1027_R76596(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Adds a fixed amount for each frame-width band condition that holds: 720, 900, 1080, 1260 or
    ''' 1440. The blocks are independent ifs, so if several band conditions hold, their amounts
    ''' accumulate.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1027_R76590(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1027, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sOperand As String = String.Empty
        Dim fTotal As Single = 0.0
        Dim fValue As Single = 0.0
        Dim bCondition As Boolean

        'add to 720
        If winProps.CFNotSet_isCallFrameWidth07 Then
            ' This condition is cached like the others. Only the first rule method to reach it on
            ' this winProps triggers the evaluation.
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        If winProps.CF_isCallFrameWidth07 Then
            sOperand = "720"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76588", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76588, rc, AssemblyID, InstructionID, , , , , "720")
        End If

        'add to 900
        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        ' This step adds 900 when the 7-8 band condition holds, independently of the 720 step
        ' above.
        If winProps.CF_isCallFrameWidth78 Then
            sOperand = "900"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76591", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76591, rc, AssemblyID, InstructionID, , , , , "900")
        End If

        'add to 1080
        If winProps.CFNotSet_isCallFrameWidth89 Then
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        ' This step adds 1080 when the 8-9 band condition holds.
        If winProps.CF_isCallFrameWidth89 Then
            sOperand = "1080"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76592", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76592, rc, AssemblyID, InstructionID, , , , , "1080")
        End If

        'add to 1260
        bCondition = winProps.iBasePType = WeltaRia.ProductTypes.PT05AWWindowA80
        ' The 1260 step depends on product type. For A80 it needs the 9-10 band, and for A81 it
        ' needs the 0-10 band. Each band condition is evaluated only for its own type, so the
        ' other type's cache stays unset.
        If bCondition Then
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
            bCondition = winProps.CF_isCallFrameWidth910
        End If
        ' The A81 check runs only if the A80 path did not already succeed. Any other product type
        ' leaves bCondition False, and 1260 is skipped.
        If Not bCondition Then
            bCondition = winProps.iBasePType = WeltaRia.ProductTypes.PT05AWWindowA81
            If bCondition Then
                If winProps.CFNotSet_isCallFrameWidth010 Then
                    winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallFrameWidth010 = False
                End If
                bCondition = winProps.CF_isCallFrameWidth010
            End If
        End If
        ' Worked example: for A81 with both the 0-7 and 0-10 conditions true and rc "0", the 720
        ' step gives 720, then this step gives 720+1260 = 1980.
        If bCondition Then
            sOperand = "1260"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76593", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76593, rc, AssemblyID, InstructionID, , , , , "1260")
        End If

        'add to 1440
        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        ' This step adds 1440 when the 10-12 band condition holds, regardless of product type.
        If winProps.CF_isCallFrameWidth1012 Then
            sOperand = "1440"
            If FormatAsSingle(rc, fTotal) Then
                If FormatAsSingle(sOperand, fValue) Then
                    fTotal += fValue
                    rc = SingleToString(fTotal)
                Else
                    rc = sOperand
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "76594", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(76594, rc, AssemblyID, InstructionID, , , , , "1440")
        End If

        ' rc is returned to R76675, which may pass it on to the wood brickmould rule before it
        ' reaches the caller.
        Return rc

    End Function
#End Region

End Class
