' Adjusts a bill-of-materials instruction value, passed in as the string rc, by fixed offsets,
' divisors and 1/32 roundings chosen by part ID, window series ID, product type and the
' operating-panel answer, and returns the adjusted string. Every method has the same signature so
' one can hand its result to another: R88262 forwards to R88257, and R73618 chains into R73968 or
' R73970, each taking the previous rc and returning the next. Each adjustment parses rc and a
' literal constant with FormatAsSingle, applies the operation in Single precision, writes the
' number back with SingleToString and then records a history entry under a rule number. Because rc
' is passed ByVal, a caller sees the change only through the return value. Where a method reads a
' "Current Assembly" instruction, the incoming rc is discarded and replaced by the fetched value
' before any offset applies.
Imports ZALDETIA.Composites.DataAccess.CompositesTransactionsTableAdapters
Imports ZALDETIA.Components.CalcEquations
Imports ZALDETIA.DB.SQL
Imports WeltaRia
Imports WeltaRia.Aluminum
Imports WeltaRia.BOMRuleProperties
Imports WeltaRia.EstIntf
Imports WeltaRia.Interface
Imports WeltaRia.Mechanical
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports WeltaRia.Structure

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' For PartID 282 only, subtracts 1.1875 from rc and logs it under rule 88852; any other part
    ''' returns rc untouched with no history entry. Example: rc "30" becomes 28.8125 before
    ''' SingleToString turns it back into text.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88851( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        ' Single rather than Double holds the arithmetic, so results carry Single precision before
        ' they are formatted back to a string.
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'Determine if AddSubValue applies - Right Operating Sash Width
        If PartID = 282 Then
            strTrue = "1.1875"
            ' FormatAsSingle acts as a try-parse: on True dblValue holds the number read from rc;
            ' on False rc is left as it is unless it is empty.
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    ' SingleToString turns the result back into text; any later step in a chain
                    ' parses that text again with FormatAsSingle, so each step works from the
                    ' string form.
                    rc = SingleToString(dblValue)
                Else
                    ' Reached only when the literal offset itself fails to parse; rc is then
                    ' replaced by that literal text rather than combined with it.
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc gets an error text built from m_sError with the rule number and the
                ' verb, so the missing input shows up downstream; a non-empty but non-numeric rc
                ' passes through unchanged.
                rc = String.Format(m_sError, "88852", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88852, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "1.1875")
        End If
        ' The history entry is written whenever the PartID test passes, even on the fallback,
        ' error or pass-through paths, and it records rc as it stands after the step.
        Return rc
    End Function

    ''' <summary>
    ''' PartIDs 290 and 482 get 0.125 added (rule 88762), and PartID 483 gets 2.5 subtracted (rule
    ''' 88987). The two tests share no part, so at most one adjustment runs per call. Example: part
    ''' 483 with rc "40" returns 37.5; part 290 with rc "40" returns 40.125.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88763( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'Determine if AddSubValue applies
        If PartID = 290 OrElse PartID = 482 Then
            strTrue = "0.125"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    ' The add path mirrors the subtract path: the same fallback to the literal and
                    ' the same error text, with only the verb "add to" differing.
                    dblValue += dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88762", "add to")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88762, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.125")
        End If

        'Determine if AddSubValue applies
        If PartID = 483 Then
            ' This test runs independently of the first block, but since 483 is neither 290 nor
            ' 482 the two blocks never both apply.
            strTrue = "2.5"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88987", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88987, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "2.5")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' PartIDs 295 and 484 lose 2.375 (rule 88854); any other part returns rc unchanged. Example:
    ''' rc "24.5" becomes 22.125.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88853( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'Determine if AddSubValue applies
        If PartID = 295 OrElse PartID = 484 Then
            strTrue = "2.375"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88854", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88854, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "2.375")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' PartID 454 loses 0.0625 (rule 89091), one sixteenth. Example: rc "10" becomes 9.9375.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R89092( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'Determine if AddSubValue applies
        If PartID = 454 Then
            strTrue = "0.0625"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "89091", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(89091, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.0625")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Acts as a gate: only parts 348, 349 and 534 are handed to R88257; for any other part rc
    ''' comes back unchanged and nothing is logged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88262( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        'IF (Part ID='348 or Part ID='349 or Part ID='534)
        If (PartID = 348 OrElse PartID = 349 OrElse PartID = 534) Then
            ' R88257 overwrites rc with a fetched sash width, so for these parts the incoming
            ' value does not survive.
            rc = GetWindowPartInstructionValue_Case15_R88257(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds a sash width from the current assembly: fetch, one series-dependent subtraction, then
    ''' an optional subtraction for center-panel operation. Example: fetched "30", series 2, answer
    ''' "Center Panel Operating Left" gives 30 − 3.5625 − 0.25 = 26.1875; the same input with series
    ''' 4 and a left panel gives 30 − 1.375 = 28.625.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88257( _
       ByVal AssemblyID As Integer, _
       ByVal PartID As Integer, _
       ByVal InstructionID As Integer, _
       ByVal rc As String, _
       ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
       ByVal gaProps As GrilleAppInfo_WNPIV15, _
       ByVal winProps As WindowInfo_WNPIV15, _
       ByVal oAttributes As BOMLookupRoutineAttributes _
      ) As String

        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'S1: SetValue of 'Current Assembly"."Slider Sash Width'
        If True Then
            ' The "If True" block always runs: the "Slider Sash Width" instruction of "Current
            ' Assembly" becomes the new rc whatever was passed in, and the fetch is logged as rule
            ' 88258 with action GetValue.
            strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
            rc = strValue
            'Add entry to history
            AddHistoryLogEntryVirtualFunctionRule(88258, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")
        End If

        'Determine if AddSubValue applies - Stationary Sash Width
        If Not (winProps.iSeriesID = 2) AndAlso Not winProps.iSeriesID = 19 Then '2 = 350 SERIES SINGLE OPERATING WINDOW, 19 = 350 SERIES SINGLE OPERATING WINDOW CONTENT FRAME
            ' Taken together, the nested Not tests exclude series 2, 19, 6, 23 and 24, which is
            ' exactly the set the next block accepts, so every call takes one of the two
            ' subtractions and never both.
            If Not winProps.iSeriesID = 6 Then '6 = 350 SERIES SINGLE OPERATING WINDOW - 3 LITE
                If Not winProps.iSeriesID = 23 Then '23 = 350 SERIES SINGLE OPERATING PICTURE
                    If Not winProps.iSeriesID = 24 Then '24 = 350 SERIES MULTISLIDE UNIT
                        strTrue = "1.375"
                        If FormatAsSingle(rc, dblValue) Then
                            If FormatAsSingle(strTrue, dblTrue) Then
                                dblValue -= dblTrue
                                rc = SingleToString(dblValue)
                            Else
                                rc = strTrue
                            End If
                        ElseIf rc.Length = 0 Then
                            ' The error text names rule 88259, the same number the history entry
                            ' below uses, so the log and the value point at the same step.
                            rc = String.Format(m_sError, "88259", "subtract from")
                        End If

                        'Add entry to history
                        AddHistoryLogEntryStandardValueRule(88259, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "1.375")
                    End If
                End If
            End If
        End If


        'Determine if AddSubValue applies - Stationary Sash Width 
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then '2 = 350 SERIES SINGLE OPERATING WINDOW, 19 = 350 SERIES SINGLE OPERATING WINDOW CONTENT FRAME, 6 = 350 SERIES SINGLE OPERATING WINDOW - 3 LITE, 23 = 350 SERIES SINGLE OPERATING PICTURE, 24 = 350 SERIES MULTISLIDE UNIT
            ' For the five series excluded above, the larger 3.5625 comes off instead of 1.375
            ' (rule 88260).
            strTrue = "3.5625"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88260", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88260, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "3.5625")
        End If

        'Determine if AddSubValue applies
        oRule.SetMainProperties(88263, 0, 0, 0, 15, 0)

        ' SetMainProperties(88263, ...) on the shared oRule is called just before this lookup, so
        ' the lookup receives oRule already set to this rule number. Each operand builds a fresh
        ' RuleVariable for the "Unit Type / Operating Panel (Exterior View)" question, and OrElse
        ' makes the second call only when the first answer is not "Center Panel Operating Left".
        ' Only the two center-panel answers trigger the 0.25 subtraction.
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            strTrue = "0.25"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty sash width after the fetch ends up as this error text, and the history
                ' entry still logs it under 88263.
                rc = String.Format(m_sError, "88263", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88263, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.25")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Halves the current assembly's frame width, rounds down on a 1/32 step, then subtracts a
    ''' series offset that is rounded the same way. Example: Frame Width "61.1" halves to 30.55 and
    ''' rounds down to 30.53125; with series 4 that becomes 30.53125 − 3.34375 = 27.1875.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88264( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'S1: VirtualFunctionCall is "GetOtherAssemblyValue" 
        'Determine if AddSubValue applies
        If True Then
            ' The incoming rc is replaced by the "Frame Width" of "Current Assembly", and the
            ' fetch is logged as rule 88266.
            strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = strValue
            'Add entry to history
            AddHistoryLogEntryVirtualFunctionRule(88266, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Width")
            ' The divisor is parsed from the literal "2" like the offsets, and the history entry
            ' records the action DivideValue.
            strTrue = "2"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue /= dblTrue
                    ' Round is called with step 0.03125 and direction Down right after the
                    ' division, so an odd number of 1/32 steps falls to the lower step: 61.03125 /
                    ' 2 = 30.515625 becomes 30.5.
                    dblValue = Round(dblValue, 0.03125, RoundingDirections.Down)
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                ' A non-numeric frame width stays as fetched and is not halved; only an empty one
                ' becomes the error text.
                rc = String.Format(m_sError, "88267", "divide by")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88267, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.DivideValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "2")
        End If

        'Determine if AddSubValue applies
        If winProps.iSeriesID = 4 Then '4 = 460 SERIES SINGLE OPERATING WINDOW
            ' Series 4 and the set 2, 19, 23, 24 below do not overlap, so at most one series
            ' offset is taken; series 6 and every other series keep just the halved, rounded
            ' width.
            strTrue = "3.34375"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    dblValue = Round(dblValue, 0.03125, RoundingDirections.Down)
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88268", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88268, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "3.34375")
        End If

        'Determine if AddSubValue applies
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then '2 = 350 SERIES SINGLE OPERATING WINDOW, 19 = 350 SERIES SINGLE OPERATING WINDOW CONTENT FRAME, 23 = 350 SERIES SINGLE OPERATING PICTURE, 24 = 350 SERIES MULTISLIDE UNIT
            ' Unlike the sash width in R88257, series 6 is not in this list, so it gets no offset
            ' here.
            strTrue = "5.34375"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    dblValue = Round(dblValue, 0.03125, RoundingDirections.Down)
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88269", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88269, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "5.34375")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The four PartIDs 291, 488, 438 and 487 all lose exactly 1 (rule 88749). Example: rc "36.25"
    ''' becomes 35.25.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88750( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0


        'Determine if AddSubValue applies - Upper Sash Horizontal Filler 
        If PartID = 291 OrElse PartID = 488 OrElse PartID = 438 OrElse PartID = 487 Then '#291=Upper Sash Horizontal Filler, #488 = Meeting Sash Horizontal Filler, #438 = Continuous Upper Sash Horizontal Filler , #487 = Continuous Meeting Sash Horizontal Filler
            strTrue = "1"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88749", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88749, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "1")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Part 376 loses 0.125 (rule 88993); other parts pass through. Example: rc "12" becomes
    ''' 11.875.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R88994( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'Determine if AddSubValue applies - one hump
        If PartID = 376 Then
            strTrue = "0.125"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88993", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88993, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.125")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Parts 377 and 612 gain 0.1875 (rule 89004). Example: rc "20" becomes 20.1875.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R89005( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'Determine if AddSubValue applies - On Center Mullion
        If PartID = 377 OrElse PartID = 612 Then
            strTrue = "0.1875"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue += dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "89004", "add to")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(89004, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.1875")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Frame-width chain: fetch, a series-based add, a hand-off to one of two sub-rules, then a
    ''' split by product type. The order matters because the final division also divides every
    ''' offset added or subtracted before it. Example: Frame Width "72", series 21, twin-chamber
    ''' type, with no change from R73968, gives 72 + 0.125 = 72.125, then / 2 = 36.0625.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R73618( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
        ByVal gaProps As GrilleAppInfo_WNPIV15, _
        ByVal winProps As WindowInfo_WNPIV15, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
       ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'S21: VirtualFunctionCall is "GetOtherAssemblyValue"
        'S22: SetValue of ["Current Assembly".Frame Width ]
        '[1] Collect Instruction Value
        If True Then
            ' Replaces the incoming rc with the "Frame Width" of "Current Assembly", logged as
            ' rule 66936.
            strValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = strValue
            'Add entry to history
            AddHistoryLogEntryVirtualFunctionRule(66936, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Width")
        End If

        'Determine if AddSubValue applies - Frame Width
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then '21 = 450 SERIES SLIDING GLASS DOOR, 22 = 450 SERIES SLIDING GLASS DOOR W/ MESH ROLLOUT DOOR, 23 = 350 SERIES SINGLE OPERATING PICTURE, 24 = 350 SERIES MULTISLIDE UNIT
            ' Series 21 to 24 get 0.125 added first (rule 88513). Series 21 and 22 then also go to
            ' R73968, and 23 and 24 go to R73970, so those series receive both changes, with the
            ' add applied first.
            strTrue = "0.125"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue += dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "88513", "add to")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(88513, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.125")
        End If

        'Determine if AddSubValue applies - Frame Width
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then '5 = 460 SERIES SCREEN DOOR, 4 = 460 SERIES SINGLE OPERATING WINDOW, 21 = 450 SERIES SLIDING GLASS DOOR, 22 = 450 SERIES SLIDING GLASS DOOR W/ MESH ROLLOUT DOOR
            ' Series 5, 4, 21 and 22 pass rc through R73968 for panel and product-type offsets,
            ' and its result replaces rc.
            rc = GetWindowPartInstructionValue_Case15_R73968(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Determine if AddSubValue applies - Frame Width
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then '2 = 350 SERIES SINGLE OPERATING WINDOW, 19 = 350 SERIES SINGLE OPERATING WINDOW CONTENT FRAME, 6 = 350 SERIES SINGLE OPERATING WINDOW - 3 LITE, 23 = 350 SERIES SINGLE OPERATING PICTURE, 24 = 350 SERIES MULTISLIDE UNIT
            ' This series set shares no member with the R73968 set above, so at most one of the
            ' two sub-rules runs for a given window.
            rc = GetWindowPartInstructionValue_Case15_R73970(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        'Determine if AddSubValue applies - 2x Frame Width
        If winProps.iPType = Global.WeltaRia.ProductTypes.EZ_VINYL_SPEC_TWIN_CHAMBER Then
            ' Twin-chamber products have the accumulated width divided by 2 (rule 73977), after
            ' all the series and panel offsets above.
            strTrue = "2"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    ' No Round follows this division, unlike R88264, so the result can fall
                    ' between 1/32 steps; for example, 73 / 3 is not a whole number of steps.
                    dblValue /= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "73977", "divide by")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(73977, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.DivideValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "2")
        End If
        'Determine if AddSubValue applies - '{ Case for Masterframe Product Types}
        If winProps.iPType = Global.WeltaRia.ProductTypes.EZ_VINYL_SPEC_THREE_CHAMBER Then
            ' Three-chamber products are divided by 3 (rule 73978) in the same way.
            strTrue = "3"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue /= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "73978", "divide by")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(73978, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.DivideValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "3")
        End If
        'Determine if AddSubValue applies - '{ Case for Masterframe Product Types}
        If winProps.iPType = Global.WeltaRia.ProductTypes.EZ_VINYL_SPEC_FOUR_CHAMBER Then
            ' Four-chamber products are divided by 4 (rule 73979); a width already reduced to
            ' 70.1875 by R73968 becomes 17.546875.
            strTrue = "4"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue /= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "73979", "divide by")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(73979, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.DivideValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Applies panel and product-type offsets to a frame width already in rc. It is called from
    ''' R73618 for series 5, 4, 21 and 22. Each answer check first resets oRule to its own rule
    ''' number, and the four-chamber check runs whatever the panel answer is. Example: rc "72.125",
    ''' answer "Left Operating Panel (Exterior View)", four-chamber type gives 72.125 − 1.5 − 0.4375
    ''' = 70.1875.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R73968( _
       ByVal AssemblyID As Integer, _
       ByVal PartID As Integer, _
       ByVal InstructionID As Integer, _
       ByVal rc As String, _
       ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
       ByVal gaProps As GrilleAppInfo_WNPIV15, _
       ByVal winProps As WindowInfo_WNPIV15, _
       ByVal oAttributes As BOMLookupRoutineAttributes _
      ) As String
        Dim strValue, strTrue As String
        Dim dblValue, dblTrue As Single
        strValue = String.Empty
        dblValue = 0
        dblTrue = 0

        'Determine if AddSubValue applies - Frame Width
        oRule.SetMainProperties(66937, 0, 0, 0, 15, 0)

        ' A left or right operating panel subtracts 1.5 (rule 66937), with oRule set to 66937 just
        ' above so the lookup receives that rule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" Then
            strTrue = "1.5"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "66937", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(66937, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "1.5")
        End If

        'S43: AddSubValue with a "Add To" operation to value "1"
        'Determine if AddSubValue applies - Stationary Sash Width 
        oRule.SetMainProperties(73973, 0, 0, 0, 15, 0)

        ' Three answers add 1 (rule 73973): the 3LITE left and right panels and "Left & Right
        ' Operating Panels". Up to three lookups run, each with a new RuleVariable, until one
        ' matches.
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then
            strTrue = "1"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue += dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                ' The error text carries rule 73973 and "add to", matching the AddValue history
                ' entry that follows.
                rc = String.Format(m_sError, "73973", "add to")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(73973, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "1")
        End If

        'S29 AddSubValue with a "Subtract From" operation to value "2 5/16"
        'Determine if AddSubValue applies - One Center Mullion/Center Sash Width 
        oRule.SetMainProperties(73971, 0, 0, 0, 15, 0)

        ' The center-panel answers subtract 2.3125 here (rule 73971), while the same answers take
        ' off only 0.25 in R88257.
        If CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.RuleDefinition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            strTrue = "2.3125"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "73971", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(73971, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "2.3125")
        End If
        'Determine if AddSubValue applies - Meeting Sash Width smaller visual Case for Masterframe Product Types
        If winProps.iPType = Global.WeltaRia.ProductTypes.EZ_VINYL_SPEC_FOUR_CHAMBER Then
            ' Four-chamber products lose another 0.4375 (rule 73972) regardless of the panel
            ' answer; in R73618 the same product type is later divided by 4, so this offset is
            ' also divided.
            strTrue = "0.4375"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(strTrue, dblTrue) Then
                    dblValue -= dblTrue
                    rc = SingleToString(dblValue)
                Else
                    rc = strTrue
                End If
            ElseIf rc.Length = 0 Then
                ' As with every step here, an empty rc becomes the error text only if no earlier
                ' step has already filled it.
                rc = String.Format(m_sError, "73972", "subtract from")
            End If

            'Add entry to history
            AddHistoryLogEntryStandardValueRule(73972, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SubtractValue, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "0.4375")
        End If

        Return rc
    End Function


End Class
