' Works out bill-of-materials part instruction values for windows by adjusting or replacing a
' string result as rules fire in a fixed order. In case 15 the entry routine takes the incoming
' value `rc`, passes it through the rule helpers whose conditions hold, then applies fixed offsets
' keyed on assembly and part IDs, and returns the final text. Each later step works on the `rc`
' left by the one before, so reordering the steps changes the numbers. The custom conditions are
' cached on `winProps` through paired `CFNotSet_`/`CF_` fields, so each is evaluated at most once
' per `winProps`. Cases 991, 994 and 753 build a `BOMRule` from the source window and return a
' custom routine value or a question-driven value.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.pkLibrary.BillOfMaterials
Imports WeltaRia.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instruction Rules"
#Region "Part Instructions"
#Region "Case 15"
    ''' <summary>
    ''' Entry point for case 15. It chains the rule helpers and fixed offsets onto `rc` and logs
    ''' every offset it applies. Example for assembly 216 with the 72759 condition true and `rc`
    ''' "40": R72759 subtracts 1.625 to give 38.375, then the 86809 step subtracts 1.4375 to give
    ''' 36.9375.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R69716(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0
        Dim bCondition As Boolean


        ' Tags the rule with ID 72759 before its question is read, so the following
        ' `CSRuleVariableValue` lookup is made under that rule.
        oRule.SetMainProperties(72759, (0), (0), (0), (0), (0))

        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question,
        winProps.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "Wood Inside")
        If bCondition Then
            If winProps.CFNotSet_IsClientM8733 Then
                winProps.CF_IsClientM8733 = CustomCondition("IsClientM8733", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsClientM8733 = False
            End If
            bCondition = Not winProps.CF_IsClientM8733
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsToplitePresent Then
                winProps.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsToplitePresent = False
            End If
            bCondition = Not winProps.CF_IsToplitePresent
            If bCondition Then
                If winProps.CFNotSet_IsClientM8733 Then
                    winProps.CF_IsClientM8733 = CustomCondition("IsClientM8733", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsClientM8733 = False
                End If
                bCondition = Not winProps.CF_IsClientM8733
            End If
        End If
        If bCondition Then
            rc = GetWindowPartInstructionValue_Case15_R72759(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        oRule.SetMainProperties(72760, (0), (0), (0), (0), (0))

        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question,
        winProps.QV12_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material")) = "PVC Capped Inside")
        If bCondition Then
            If winProps.CFNotSet_IsToplitePresent Then
                winProps.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsToplitePresent = False
            End If
            bCondition = winProps.CF_IsToplitePresent
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientM8733 Then
                winProps.CF_IsClientM8733 = CustomCondition("IsClientM8733", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsClientM8733 = False
            End If
            bCondition = winProps.CF_IsClientM8733
        End If
        If bCondition Then
            rc = GetWindowPartInstructionValue_Case15_R72760(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Runs after the rule helpers, so for assembly 216 it stacks on any 1.625 or 1.125 they
        ' already subtracted.
        If (AssemblyID = 216) Then
            sLocalValue = "1.4375"
            ' This parse-then-adjust pattern repeats throughout the file. If `rc` is numeric, the
            ' literal offset is applied. If the literal fails to parse, `rc` becomes the literal.
            ' If `rc` is empty, it becomes an `m_sError` message built from the rule ID and verb.
            ' A non-empty, non-numeric `rc` is passed through unchanged.
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "86809", "subtract from")
            End If
            ' History is logged whenever the assembly matches, including when `rc` ended up as an
            ' error message or unchanged text.
            AddHistoryLogEntryStandardValueRule(86809, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "1.4375")
        End If

        ' Covers each pairing of assemblies 214/215 with parts 512/513. Unlike the other steps it
        ' adds 0.3125, which is why it logs `AddSubtractTo` and uses "add to" in the error text.
        If ((AssemblyID = 214) AndAlso (PartID = 512)) OrElse
        ((AssemblyID = 214) AndAlso (PartID = 513)) OrElse
        ((AssemblyID = 215) AndAlso (PartID = 513)) OrElse
        ((AssemblyID = 215) AndAlso (PartID = 512)) Then
            sLocalValue = "0.3125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 += single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "86888", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(86888, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractTo, BomHistoryTargets.Numeric, "0.3125")
        End If

        ' The fifth argument, 15, matches this case number, as 753 does for case 753 further down.
        oRule.SetMainProperties(84332, (0), (0), (0), (15), (0))

        ' `AndAlso` short-circuits, so the Luma question is only read for part 550 in series 18.
        If (PartID = 550) AndAlso (winProps.iSeriesID = 18) AndAlso
            (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_LumaExtensionMaterialAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_LumaExtensionMaterialAnswer,
            RuleSections.Frame, "Frame", "Luma Extension Material")) = "Aluminum") Then

            ' Replaces `rc` with another assembly's cut length instead of adjusting it. Any offset
            ' applied earlier to part 550 is discarded, including the 1.125 that R72760 takes off
            ' in assembly 216.
            sLocalValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Extensions Assembly Cut Length")

            rc = sLocalValue
            AddHistoryLogEntryVirtualFunctionRule(84332, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Value,
            BomHistoryTargets.Numeric, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Extensions Assembly Cut Length")
        End If

        Return rc
    End Function

    Private Function GetWindowPartInstructionValue_Case15_R72759(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        If (AssemblyID = 216) Then
            sLocalValue = "1.625"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72764", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(72764, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "1.625")
        End If

        Return rc
    End Function

    Private Function GetWindowPartInstructionValue_Case15_R72760(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        If ((AssemblyID = 216) AndAlso (PartID = 296)) OrElse
        ((AssemblyID = 216) AndAlso (PartID = 542)) OrElse
        ((AssemblyID = 216) AndAlso (PartID = 549)) OrElse
        ((AssemblyID = 216) AndAlso (PartID = 550)) Then

            sLocalValue = "1.125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72762", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(72762, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "1.125")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Two independent subtractions that can both fire. The second matches part 194 in any
    ''' assembly, so assembly 217 with part 194 loses 1.75 + 1.125 = 2.875; for example "20" becomes
    ''' 17.125.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R72754(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0

        If (AssemblyID = 217) Then
            sLocalValue = "1.75"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72752", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(72752, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "1.75")
        End If

        ' The `OrElse` chain is not limited to one assembly: part 194 qualifies on its own, and so
        ' does every part of assemblies 214 and 215.
        If (AssemblyID = 214) OrElse (AssemblyID = 215) OrElse (PartID = 194) Then
            sLocalValue = "1.125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72755", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(72755, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "1.125")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Subtracts 0.3125 only for parts 560 and 561, so "24" becomes 23.6875. Other parts return
    ''' `rc` untouched.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R90210(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        If (PartID = 560) OrElse (PartID = 561) Then
            sLocalValue = "0.3125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "90209", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(90209, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "0.3125")
        End If

        Return rc
    End Function

    Private Function GetWindowPartInstructionValue_Case15_R84703(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        ' Parts 562/566 and 563/565 are disjoint sets, so at most one of the two subtractions in
        ' this method applies to a given part.
        If (PartID = 562) OrElse (PartID = 566) Then
            sLocalValue = "4.5625"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "84702", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(84702, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "4.5625")
        End If

        ' Example: part 565 with `rc` "10" yields 6.1875.
        If (PartID = 563) OrElse (PartID = 565) Then
            sLocalValue = "3.8125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "84704", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(84704, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "3.8125")
        End If

        Return rc
    End Function

    Private Function GetWindowPartInstructionValue_Case15_R83783(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        ' Has the same shape as R84703 but takes off 4.5 rather than 4.5625 for parts 562/566, and
        ' logs under different rule IDs.
        If (PartID = 562) OrElse (PartID = 566) Then
            sLocalValue = "4.5"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83782", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(83782, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "4.5")
        End If

        If (PartID = 563) OrElse (PartID = 565) Then
            sLocalValue = "3.8125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83781", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(83781, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "3.8125")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Combines a part 562/566 offset, a series-dependent offset for part 563, and a part 609
    ''' offset, applied in that order to the same `rc`.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R83780(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        If (PartID = 562) OrElse (PartID = 566) Then
            sLocalValue = "3.9375"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "74233", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(74233, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "3.9375")
        End If

        If (winProps.iSeriesID <> 21) AndAlso (winProps.iSeriesID <> 22) AndAlso (winProps.iSeriesID <> 23) AndAlso (winProps.iSeriesID <> 24) Then
            rc = GetWindowPartInstructionValue_Case15_R89969(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Example: part 563 with `rc` "50" becomes 45.875 in series 22 but 46.1875 in any series
        ' outside 21–24.
        If (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
            rc = GetWindowPartInstructionValue_Case15_R89970(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Part 609 is outside every earlier condition in this method, so only this 3.9375
        ' subtraction touches it here.
        If (PartID = 609) Then
            sLocalValue = "3.9375"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "89952", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(89952, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "3.9375")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Subtracts 3.8125 from part 563 for series other than 21–24.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R89969(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        If (PartID = 563) Then
            sLocalValue = "3.8125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "89967", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(89967, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "3.8125")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Subtracts 4.125 from part 563 for series 21–24, which is 0.3125 more than R89969 takes off.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R89970(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sLocalValue As String = String.Empty
        Dim single1 As Single = 0.0
        Dim single2 As Single = 0.0


        If (PartID = 563) Then
            sLocalValue = "4.125"
            If FormatAsSingle(rc, single1) Then
                If (FormatAsSingle(sLocalValue, single2)) Then
                    single1 -= single2
                    rc = SingleToString(single1)
                Else
                    rc = sLocalValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "89971", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(89971, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddSubtractFrom, BomHistoryTargets.Numeric, "4.125")
        End If

        Return rc
    End Function
#End Region

#Region "Case 991"
    ''' <summary>
    ''' Returns whatever the `Get_IGP_Glass_Pricing` custom routine produces for this window,
    ''' assembly and part, and logs it under rule 74917. No `rc` is passed in, so the result does
    ''' not depend on any earlier value.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case991(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        With SourceWindow
            '' create Wrap/GrilleApp and Rule objects for easy setting of property values
            Dim oWrapping As MIREVELWrapping = Nothing
            Dim oGrilleApp As AGrilleApp = Nothing
            oWrapping = .ParentWrapping
            oGrilleApp = .Grilleapp
            Dim oRule As New BOMRule
            oRule.Window = SourceWindow
            oRule.Wrapping = oWrapping
            oRule.GrilleApp = oGrilleApp

            Dim sLocalValue As String = String.Empty

            ' The lookup attributes carry the window, assembly and part into the custom routine.
            Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)

            ' The condition is a constant, so the custom routine is called on every invocation.
            If (True) Then
                sLocalValue = CustomBOMValue("Get_IGP_Glass_Pricing", New CustomBOMValueParam(oLookupAttributes))

                sReturnValue = sLocalValue
                AddHistoryLogEntryCustomFunctionRule(74917, sReturnValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Value,
                BomHistoryTargets.Numeric, "Get_IGP_Glass_Pricing")
            End If

            ' Returning inside the `With` block leaves the function directly. An empty routine
            ' result is returned as an empty string with no error text substituted.
            Return sReturnValue
        End With

    End Function
#End Region

#Region "Case 994"
    ''' <summary>
    ''' Same structure as case 991, but it returns the `GetIGPGlassDescription` custom value and
    ''' logs it under rule 76262.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case994(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        With SourceWindow
            '' create Wrap/GrilleApp and Rule objects for easy setting of property values
            Dim oWrapping As MIREVELWrapping = Nothing
            Dim oGrilleApp As AGrilleApp = Nothing
            oWrapping = .ParentWrapping
            oGrilleApp = .Grilleapp
            Dim oRule As New BOMRule
            oRule.Window = SourceWindow
            oRule.Wrapping = oWrapping
            oRule.GrilleApp = oGrilleApp

            Dim sLocalValue As String = String.Empty

            Dim oLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)

            If (True) Then
                sLocalValue = CustomBOMValue("GetIGPGlassDescription", New CustomBOMValueParam(oLookupAttributes))

                sReturnValue = sLocalValue
                AddHistoryLogEntryCustomFunctionRule(76262, sReturnValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Value,
                BomHistoryTargets.Numeric, "GetIGPGlassDescription")
            End If

            Return sReturnValue
        End With

    End Function
#End Region

#End Region

#Region "Source Window Instructions"
#Region "Case 753"

    ''' <summary>
    ''' Starts from an empty string, lets a Sliding-type rule fill it in, then lets the
    ''' inventory-mode question override it. The question rule runs last, so it wins whenever both
    ''' apply.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case753(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        With SourceWindow
            '' create Wrap/GrilleApp and Rule objects for easy setting of property values
            Dim oWrapping As MIREVELWrapping = Nothing
            Dim oGrilleApp As AGrilleApp = Nothing
            oWrapping = .ParentWrapping
            oGrilleApp = .Grilleapp
            Dim oRule As New BOMRule
            oRule.Window = SourceWindow
            oRule.Wrapping = oWrapping
            oRule.GrilleApp = oGrilleApp

            Dim sOrigValue As String = String.Empty
            ' Reads the window's properties once; both the base-type test and the inventory-mode
            ' question use this same object.
            Dim winProps As New WindowInfo_WNPIV753(SourceWindow)
            ' The null-or-empty check guards `IndexOf`. The match is a case-insensitive substring
            ' test, so any base type containing "sliding" qualifies, whatever its case.
            If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) > -1 Then
                sReturnValue = GetWindowPartInstructionValue_Case753_R67513(AssemblyID, PartID, InstructionID, sReturnValue, oRule, winProps)
            End If


            ' Sets rule 69792 as the current rule before its question is evaluated.
            oRule.SetMainProperties(69792, (0), (0), (0), (753), (0))

            ' When the answer is "Yes", any value the sliding rule produced is replaced by the
            ' fixed text "CUSTOM0". Any other answer leaves the earlier result, possibly empty, as
            ' the return value.
            If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DisableInventoryModeAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_DisableInventoryModeAnswer,
            RuleSections.UnitType, "Unit Type", "Disable Inventory Mode")) = "Yes") Then
                sOrigValue = "CUSTOM0"
                sReturnValue = sOrigValue
                AddHistoryLogEntryStandardValueRule(69792, sReturnValue, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Value, BomHistoryTargets.Numeric, "CUSTOM0")
            End If
            Return sReturnValue
        End With
    End Function
#End Region

#End Region

#End Region

End Class
