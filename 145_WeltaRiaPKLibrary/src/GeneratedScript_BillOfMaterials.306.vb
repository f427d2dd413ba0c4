Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports WeltaRia.PKLibrary.PKMath
Imports ZALDETIA.BOMLibrary

Imports WeltaRia.PKAdapter
Imports WeltaRia.PKLibrary.nPKServer

'This file will hold all the generated Assembly instructions.  When the app is bugfixed with new code in the GeneratedScript
'it will effect every part of the product.

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instruction Code"

    ''' <summary>
    ''' Maps the Glazing Method answer to "Thermo" or "Single". Answers in neither list leave the
    ''' result empty. The two answer lists share no entry, so at most one branch assigns rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case901(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oSourceW As WeltaRia.AWindow : oSourceW = SourceWindow
        Dim oSourceWrapping As WeltaRia.MIREVELWrapping : oSourceWrapping = Nothing
        ' SourceWindow must not be Nothing, because ParentWrapping and Grilleapp are read from it
        ' here without a check.
        Dim oGrilleApp As WeltaRia.AGrilleApp : oGrilleApp = Nothing : oSourceWrapping = oSourceW.ParentWrapping : oGrilleApp = oSourceW.Grilleapp
        Dim oRule As New BOMRule() : oRule.Window = oSourceW : oRule.Wrapping = oSourceWrapping : oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty : Dim sLittleCode As String = String.Empty

        Dim winProps As New WindowInfo_WNAIV901(oSourceW) 'dim our window summary object to use it's properties
        oRule.SetMainProperties(70740, 0, 901, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
        ' The same RuleVariable is rebuilt and evaluated for each alternative answer, up to three
        ' times, and OrElse stops at the first match. Comparisons are against the exact answer
        ' text, so the "&" and the commas must stay as written.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", _
                                               RuleVariableTypes.Username, _
                                               winProps.QV2_Glass_GlazingMethodAnswer, _
                                               RuleSections.None, _
                                               "Glass", "Glazing Method")) = "Thermo Exterior Single Interior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", _
                                               RuleVariableTypes.Username, _
                                               winProps.QV2_Glass_GlazingMethodAnswer, _
                                               RuleSections.None, _
                                               "Glass", "Glazing Method")) = "Thermo Exterior & Interior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", _
                                               RuleVariableTypes.Username, _
                                               winProps.QV2_Glass_GlazingMethodAnswer, _
                                               RuleSections.None, _
                                               "Glass", "Glazing Method")) = "Exterior Set Only, Thermo" Then

            sLittleCode = "Thermo"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(70740, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "Thermo")
        End If

        ' Resets the rule ID to 70751 before the second condition, so that evaluation is tied to
        ' this rule and not to 70740.
        oRule.SetMainProperties(70751, 0, 901, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", _
                                               RuleVariableTypes.Username, _
                                               winProps.QV2_Glass_GlazingMethodAnswer, _
                                               RuleSections.None, _
                                               "Glass", "Glazing Method")) = "Single Exterior & Interior" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", _
                                               RuleVariableTypes.Username, _
                                               winProps.QV2_Glass_GlazingMethodAnswer, _
                                               RuleSections.None, _
                                               "Glass", "Glazing Method")) = "Exterior Set Only, Single" Then

            sLittleCode = "Single"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(70751, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "Single")
        End If
        ' Empty when no listed glazing answer matched.
        GetWindowInstructionValue_Case901 = rc
    End Function

    ''' <summary>
    ''' Returns the display name of the current Exterior Panel Glass Type answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case899(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oSourceW As WeltaRia.AWindow : oSourceW = SourceWindow
        Dim oSourceWrapping As WeltaRia.MIREVELWrapping : oSourceWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp : oGrilleApp = Nothing : oSourceWrapping = oSourceW.ParentWrapping : oGrilleApp = oSourceW.Grilleapp
        Dim oRule As New BOMRule() : oRule.Window = oSourceW : oRule.Wrapping = oSourceWrapping : oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty : Dim sLittleCode As String = String.Empty

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is always true, so the lookup and its log entry always run.
        If 3 = 3 Then
            sLittleCode = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Glass", "Exterior Panel Glass Type")
            rc = sLittleCode
            AddHistoryLogEntryVirtualFunctionRule(70742, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, "Get Question Current Answer Display Name (Window)", "Glass", "Exterior Panel Glass Type")
        End If
        
        GetWindowInstructionValue_Case899 = rc
    End Function

    ''' <summary>
    ''' Builds the left-hand slider PVC frame code from "A---", then the looked-up base colour code,
    ''' then "PFPC--L". With a lookup result of "XY" the value is "A---XYPFPC--L".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case892(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oSourceW As WeltaRia.AWindow : oSourceW = SourceWindow
        Dim oSourceWrapping As WeltaRia.MIREVELWrapping : oSourceWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp : oGrilleApp = Nothing : oSourceWrapping = oSourceW.ParentWrapping : oGrilleApp = oSourceW.Grilleapp
        Dim oRule As New BOMRule() : oRule.Window = oSourceW : oRule.Wrapping = oSourceWrapping : oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty : Dim sLittleCode As String = String.Empty : Dim sBaseColor As String = ""

        Dim winProps As New WindowInfo_WNAIV892(oSourceW) 'dim our window summary object to use it's properties
        If 4 = 4 Then
            sLittleCode = "A---"
            rc = sLittleCode
            ' Logged as UpdateValue because it replaces whatever rc held. The two later steps log
            ' AppendValue with the running value.
            AddHistoryLogEntryStandardValueRule(70454, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "A---")

            ' Must stay before the CSRuleVariableValue call below, which receives oRule with these
            ' main and lookup properties.
            oRule.SetMainProperties(70455, 0, 892, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code") '386 = Slider, 450 = PVC; Get value from User Defined lookup table of these constants
            sBaseColor = CSRuleVariableValue(oRule, _
                                             New RuleVariable("QV2_BaseColor_BaseColorAnswer", _
                                             RuleVariableTypes.Username, _
                                             winProps.QV2_BaseColor_BaseColorAnswer, _
                                             RuleSections.ApplyBaseColor, _
                                             "Base Color", "Base Color")) 'determined by Base Color Question

            ' The base colour answer is the lookup key. The returned text is appended as it is,
            ' with no separator.
            sLittleCode = DataAccess.LookupAttribute(sBaseColor, String.Empty, String.Empty, "450") 'constant for PVC
            rc &= sLittleCode
            AddHistoryLogEntryLookupTableRule(70455, rc, AssemblyID, InstructionID, _
                                                -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.BOMRecord, _
                                                "Slider PVC Base Color Code")

            ' The suffix "L" is the only difference from Case893, which ends in "R" and logs under
            ' rules 70458 to 70460.
            sLittleCode = "PFPC--L"
            rc &= sLittleCode
            AddHistoryLogEntryStandardValueRule(70457, rc, AssemblyID, InstructionID, _
                                                  -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.BOMRecord, _
                                                  "PFPC--L")
        End If

        GetWindowInstructionValue_Case892 = rc
    End Function

    ''' <summary>
    ''' Right-hand counterpart of Case892. It uses the same prefix and colour lookup, with the
    ''' suffix "PFPC--R".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case893(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oSourceW As WeltaRia.AWindow : oSourceW = SourceWindow
        Dim oSourceWrapping As WeltaRia.MIREVELWrapping : oSourceWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp : oGrilleApp = Nothing : oSourceWrapping = oSourceW.ParentWrapping : oGrilleApp = oSourceW.Grilleapp
        Dim oRule As New BOMRule() : oRule.Window = oSourceW : oRule.Wrapping = oSourceWrapping : oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty : Dim sLittleCode As String = String.Empty : Dim sBaseColor As String = ""

        Dim winProps As New WindowInfo_WNAIV893(oSourceW) 'dim our window summary object to use it's properties
        If 4 = 4 Then
            sLittleCode = "A---"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(70458, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "A---")

            oRule.SetMainProperties(70459, 0, 893, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code") '386 = Slider, 450 = PVC; Get value from User Defined lookup table of these constants
            sBaseColor = CSRuleVariableValue(oRule, _
                                             New RuleVariable("QV2_BaseColor_BaseColorAnswer", _
                                             RuleVariableTypes.Username, _
                                             winProps.QV2_BaseColor_BaseColorAnswer, _
                                             RuleSections.ApplyBaseColor, _
                                             "Base Color", "Base Color")) 'determined by Base Color Question

            sLittleCode = DataAccess.LookupAttribute(sBaseColor, String.Empty, String.Empty, "450") 'constant for PVC
            rc &= sLittleCode
            AddHistoryLogEntryLookupTableRule(70459, rc, AssemblyID, InstructionID, _
                                                -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.BOMRecord, _
                                                "Slider PVC Base Color Code")

            sLittleCode = "PFPC--R"
            rc &= sLittleCode
            AddHistoryLogEntryStandardValueRule(70460, rc, AssemblyID, InstructionID, _
                                                  -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.BOMRecord, _
                                                  "PFPC--R")
        End If

        GetWindowInstructionValue_Case893 = rc
    End Function

    ''' <summary>
    ''' Dispatches on AssemblyID. 126 and 129 deduct from frame width, and 127 and 128 deduct from
    ''' frame height. Any other AssemblyID returns an empty string. The ID tests are disjoint, so at
    ''' most one helper runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case745(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oSourceW As WeltaRia.AWindow : oSourceW = SourceWindow
        Dim oSourceWrapping As WeltaRia.MIREVELWrapping : oSourceWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp : oGrilleApp = Nothing : oSourceWrapping = oSourceW.ParentWrapping : oGrilleApp = oSourceW.Grilleapp
        Dim oRule As New BOMRule() : oRule.Window = oSourceW : oRule.Wrapping = oSourceWrapping : oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV745(oSourceW) 'dim our window summary object to use it's properties
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' rc is still empty here. Each helper replaces it with the frame dimension rather than
        ' building on it.
        If AssemblyID = 126 Then
            rc = GetWindowInstructionValue_Case745_R66823(AssemblyID, _
            InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 127 OrElse AssemblyID = 128 Then
            rc = GetWindowInstructionValue_Case745_R66824(AssemblyID, _
            InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 129 Then
            rc = GetWindowInstructionValue_Case745_R67812(AssemblyID, _
            InstructionID, rc, oRule, winProps, oAttributes)
        End If
        GetWindowInstructionValue_Case745 = rc
    End Function

    ''' <summary>
    ''' Frame width for assembly 126, reduced by 3.0625 for series 1 only. Other series return the
    ''' raw width text. Example: a width of 36 gives "32.9375".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case745_R66823(ByVal AssemblyID As Integer, _
                ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                ByVal winProps As WindowInfo_WNAIV745, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        'Instruction Number - 45 Instruction Name - Get Dimension Value (Window) with Instruction String Constant - Frame Width
        Dim sDimensionName As String = String.Empty 'dim our dimension name used for reading CS Variables
        Dim fRangeCheck As Single = 0 'dim our range check variable
        Dim fRangeCheck1 As Single = 0 'dim our range check variable

        'validate instruction to run
        If 3 = 3 Then
            ' Kept as text because the result stays a string. It is parsed to Single only when a
            ' deduction applies.
            sDimensionName = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sDimensionName
            AddHistoryLogEntryVirtualFunctionRule(66820, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                "Get Dimension Value (Window)", "Frame Width")

            'Instruction String Constant - 3.0625; Contains Qty Formula - No
            'If (1)Any of the following statements is true then ((2)Series Of Window = 1) 

            If winProps.iSeriesID = 1 Then
                ' 3.0625 is 49/16, so it is held exactly in a Single and adds no rounding of its
                ' own.
                sDimensionName = "3.0625"

                'validate string input
                If FormatAsSingle(rc, fRangeCheck) Then

                    'validate constant input
                    If FormatAsSingle(sDimensionName, fRangeCheck1) Then

                        'run the operation
                        fRangeCheck -= fRangeCheck1
                        ' The difference is written back as text. A width under 3.0625 gives a
                        ' negative value, since no lower bound is applied.
                        rc = SingleToString(fRangeCheck)
                    Else
                        'if no constant use dimension
                        rc = sDimensionName
                    End If

                ElseIf rc.Length = 0 Then
                    ' Only an empty dimension becomes the m_sError message. Non-empty text that
                    ' does not parse is kept unchanged. In every case the history entry below is
                    ' still written.
                    rc = String.Format(m_sError, "66821", _
                    "subtract from")
                End If

                'history logging
                AddHistoryLogEntryStandardValueRule(66821, rc, AssemblyID, InstructionID, _
                    -1, -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.BOMRecord, _
                    "3.0625") 'Magic String

            End If
        End If
        GetWindowInstructionValue_Case745_R66823 = rc
    End Function

    ''' <summary>
    ''' Frame height for assemblies 127 and 128. Series 1 deducts 3.625, series 18 deducts 2, and
    ''' any other series keeps the raw height. Example: a height of 48 gives "44.375" for series 1
    ''' and "46" for series 18.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case745_R66824(ByVal AssemblyID As Integer, _
                ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                ByVal winProps As WindowInfo_WNAIV745, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        'Instruction Number - 45 Instruction Name - Get Dimension Value (Window) with Instruction String Constant - Frame Height
        Dim sDimensionName As String = String.Empty 'dim our dimension name used for reading CS Variables
        Dim fRangeCheck As Single = 0 'dim our range check variable
        Dim fRangeCheck1 As Single = 0 'dim our range check variable

        'validate instruction to run
        If 3 = 3 Then
            sDimensionName = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sDimensionName
            AddHistoryLogEntryVirtualFunctionRule(66822, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                "Get Dimension Value (Window)", "Frame Height")

            'Instruction String Constant - 3.625; Contains Qty Formula - No
            'If (1)Any of the following statements is true then ((2)Series Of Window = 1) 

            If winProps.iSeriesID = 1 Then
                ' 3.625 is 29/8 and is exact in a Single.
                sDimensionName = "3.625"

                'validate string input
                If FormatAsSingle(rc, fRangeCheck) Then

                    'validate constant input
                    If FormatAsSingle(sDimensionName, fRangeCheck1) Then

                        'run the operation
                        fRangeCheck -= fRangeCheck1
                        rc = SingleToString(fRangeCheck)
                    Else
                        'if no constant use dimension
                        rc = sDimensionName
                    End If

                ElseIf rc.Length = 0 Then
                    rc = String.Format(m_sError, "66825", _
                    "subtract from")
                End If

                'history logging
                AddHistoryLogEntryStandardValueRule(66825, rc, AssemblyID, InstructionID, _
                    -1, -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.BOMRecord, _
                    "3.625") 'Magic String

            End If
            'Instruction String Constant - 2; Contains Qty Formula - No
            'If (1)Any of the following statements is true then ((2)Series Of Window = 18) 

            If winProps.iSeriesID = 18 Then
                ' Series 1 and 18 are exclusive, so only one of the two deductions ever applies to
                ' rc.
                sDimensionName = "2"

                'validate string input
                If FormatAsSingle(rc, fRangeCheck) Then

                    'validate constant input
                    If FormatAsSingle(sDimensionName, fRangeCheck1) Then

                        'run the operation
                        fRangeCheck -= fRangeCheck1
                        rc = SingleToString(fRangeCheck)
                    Else
                        'if no constant use dimension
                        rc = sDimensionName
                    End If

                ElseIf rc.Length = 0 Then
                    ' Uses rule 68320 in both the error text and the log, so a failed series 18
                    ' deduction is traced to this rule.
                    rc = String.Format(m_sError, "68320", _
                    "subtract from")
                End If

                'history logging
                AddHistoryLogEntryStandardValueRule(68320, rc, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.BOMRecord, _
                    "2") 'Magic String

            End If
        End If
        GetWindowInstructionValue_Case745_R66824 = rc
    End Function

    ''' <summary>
    ''' Same width deduction as R66823, for assembly 129. It logs under rules 67811 and 67813 so the
    ''' two assemblies stay distinct in the history.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case745_R67812(ByVal AssemblyID As Integer, _
                ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, _
                ByVal winProps As WindowInfo_WNAIV745, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'Instruction Number - 45 Instruction Name - Get Dimension Value (Window) with Instruction String Constant - Frame Width
        Dim sDimensionName As String = String.Empty 'dim our dimension name used for reading CS Variables
        Dim fRangeCheck As Single = 0 'dim our range check variable
        Dim fRangeCheck1 As Single = 0 'dim our range check variable

        'validate instruction to run
        If 3 = 3 Then
            sDimensionName = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sDimensionName
            AddHistoryLogEntryVirtualFunctionRule(67811, rc, AssemblyID, InstructionID, -1, -1, _
                BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                "Get Dimension Value (Window)", "Frame Width")

            'Instruction String Constant - 3.0625; Contains Qty Formula - No
            'If (1)Any of the following statements is true then ((2)Series Of Window = 1) 

            If winProps.iSeriesID = 1 Then
                sDimensionName = "3.0625"

                'validate string input
                If FormatAsSingle(rc, fRangeCheck) Then

                    'validate constant input
                    If FormatAsSingle(sDimensionName, fRangeCheck1) Then

                        'run the operation
                        fRangeCheck -= fRangeCheck1
                        rc = SingleToString(fRangeCheck)
                    Else
                        'if no constant use dimension
                        rc = sDimensionName
                    End If

                ElseIf rc.Length = 0 Then
                    rc = String.Format(m_sError, "67813", _
                    "subtract from")
                End If

                'history logging
                AddHistoryLogEntryStandardValueRule(67813, rc, AssemblyID, InstructionID, -1, _
                    -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.BOMRecord, _
                    "3.0625") 'Magic String

            End If
        End If
        GetWindowInstructionValue_Case745_R67812 = rc
    End Function

    ''' <summary>
    ''' The slider frame code comes wholly from the custom routine "GenerateSliderFrameSmartCode"
    ''' and is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case935(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oSourceW As WeltaRia.AWindow : oSourceW = SourceWindow
        Dim oSourceWrapping As WeltaRia.MIREVELWrapping : oSourceWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp : oGrilleApp = Nothing : oSourceWrapping = oSourceW.ParentWrapping : oGrilleApp = oSourceW.Grilleapp
        Dim oRule As New BOMRule() : oRule.Window = oSourceW : oRule.Wrapping = oSourceWrapping : oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty : Dim sLittleCode As String = String.Empty
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If 3 = 3 Then
            sLittleCode = CustomBOMValue("GenerateSliderFrameSmartCode", New CustomBOMValueParam(oAttributes))
            rc = sLittleCode
            AddHistoryLogEntryCustomFunctionRule(72366, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.UpdateValue, _
                                                 BomHistoryTargets.BOMRecord, "GenerateSliderFrameSmartCode")
        End If

        GetWindowInstructionValue_Case935 = rc
    End Function

    ''' <summary>
    ''' Picks a code letter from the series and answers, may append a warranty suffix, then passes
    ''' rc through up to four helpers. The letter blocks assign with "=", so a later match
    ''' overwrites an earlier one and the block order sets precedence.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754(ByVal SourceWindow As WeltaRia.AWindow, _
                                                ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim oSourceW As WeltaRia.AWindow : oSourceW = SourceWindow
        Dim oSourceWrapping As WeltaRia.MIREVELWrapping : oSourceWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp : oGrilleApp = Nothing : oSourceWrapping = oSourceW.ParentWrapping : oGrilleApp = oSourceW.Grilleapp
        Dim oRule As New BOMRule() : oRule.Window = oSourceW : oRule.Wrapping = oSourceWrapping : oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty : Dim sLittleCode As String = String.Empty

        Dim appProps As New GrilleAppInfo_WNAIV754(oGrilleApp) 'dim our grille app summary object to use it's properties

        Dim winProps As New WindowInfo_WNAIV754(oSourceW) 'dim our window summary object to use it's properties

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Instruction String Constant - T; Contains Qty Formula - No
        ' If (1)Any of the following statements is true then ((2)Series Of Window = 1)


        If winProps.iSeriesID = 1 Then

            sLittleCode = "T"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(66958, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "T")
        End If

        ' Instruction String Constant - B; Contains Qty Formula - No
        ' If (1)Any of the following statements is true then ((2)Series Of Window = 2)
        ' Or ((3)Series Of Window = 19) Or ((4)Series Of Window = 6)
        ' Or ((5)Series Of Window = 24) Or ((6)Series Of Window = 23)


        If winProps.iSeriesID = 2 _
            OrElse winProps.iSeriesID = 19 _
            OrElse winProps.iSeriesID = 6 _
            OrElse winProps.iSeriesID = 24 _
            OrElse winProps.iSeriesID = 23 Then

            ' These series are disjoint from series 1 and from the "S" list, so among the three
            ' series blocks only one can match.
            sLittleCode = "B"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(68157, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "B")
        End If

        ' Instruction String Constant - S; Contains Qty Formula - No
        ' If (1)Any of the following statements is true then ((2)Series Of Window = 4)
        ' Or ((3)Series Of Window = 5) Or ((4)Series Of Window = 18)
        ' Or ((5)Series Of Window = 21) Or ((6)Series Of Window = 22)


        If winProps.iSeriesID = 4 _
            OrElse winProps.iSeriesID = 5 _
            OrElse winProps.iSeriesID = 18 _
            OrElse winProps.iSeriesID = 21 _
            OrElse winProps.iSeriesID = 22 Then

            sLittleCode = "S"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(67857, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "S")
        End If



        ' Instruction String Constant - D; Contains Qty Formula - No
        ' If (1)Any of the following statements is true then (((2)Series Of Window = 4)
        ' And (3)Door Model Answer = 'Cambered Top')
        ' Or ((4)Series Of Window = 4) And (5)Door Model Answer = 'Round Top')


        oRule.SetMainProperties(73089, 0, 754, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
        ' Runs after the "S" block and overrides its "S" for series 4 doors with a Cambered Top or
        ' Round Top model.
        If (winProps.iSeriesID = 4 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV2_Garden_DoorModelAnswer, _
                                         RuleSections.None, _
                                         "Garden", "Door Model")) = "Cambered Top") _
            OrElse _
            (winProps.iSeriesID = 4 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV2_Garden_DoorModelAnswer, _
                                         RuleSections.None, _
                                         "Garden", "Door Model")) = "Round Top") Then

            sLittleCode = "D"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(73089, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "D")
        End If

        ' Instruction String Constant - A; Contains Qty Formula - No
        ' If (1)Any of the following statements is true then (((2)Series Of Window = 4)
        ' And ((3)DMA Glass Vintage Answer = 'Pre 2005')) Or ((4)Series Of Window = 5)
        ' And (5)DMA Glass Vintage Answer = 'Pre 2005')


        oRule.SetMainProperties(69283, 0, 754, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
        ' Runs after "D" and overrides it, so a series 4 Round Top door with Pre 2005 glass ends
        ' as "A". A series 5 door with Pre 2005 glass also moves from "S" to "A".
        If (winProps.iSeriesID = 4 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_DMAGlassVintageAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV4_Glass_DMAGlassVintageAnswer, _
                                         RuleSections.None, _
                                         "Glass", "DMA Glass Vintage")) = "Pre 2005") _
            OrElse _
            (winProps.iSeriesID = 5 _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_DMAGlassVintageAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV4_Glass_DMAGlassVintageAnswer, _
                                         RuleSections.None, _
                                         "Glass", "DMA Glass Vintage")) = "Pre 2005") Then

            sLittleCode = "A"
            rc = sLittleCode
            AddHistoryLogEntryStandardValueRule(69283, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.UpdateValue, BomHistoryTargets.BOMRecord, _
                                                      "A")
        End If


        'CUS.WTY if(((dv5WARR_w)) >0)AND(((dv6WARR_h)) >0)(GETPARENTAINST789.WTY)
        If (winProps.DV5_CallWidthValue > 0 AndAlso winProps.DV6_CallHeightValue > 0) Then
            ' Appended only when both call dimensions are positive. If no letter rule matched
            ' above, the suffix is appended to an empty rc.
            sLittleCode = CustomBOMValue("GETPARENTAINST789", New CustomBOMValueParam(oAttributes)) 'GET WTY CODE
            rc &= sLittleCode
            AddHistoryLogEntryCustomFunctionRule(66959, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.BOMRecord, _
                                                 "GETPARENTAINST789")
        End If
        ' Exclusive with the block above. When neither dimension is negative and at least one is
        ' exactly zero, no suffix is added. Example: width 30 and height 0 leave the letter alone.
        If (winProps.DV5_CallWidthValue < 0 OrElse winProps.DV6_CallHeightValue < 0) Then
            sLittleCode = "CUS" '.WTY
            rc &= sLittleCode
            AddHistoryLogEntryStandardValueRule(86887, rc, AssemblyID, InstructionID, _
                                                      -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.BOMRecord, _
                                                      "CUS")
        End If

        ' The rule ID is set before the condition because the Glass Type evaluations below receive
        ' oRule.
        oRule.SetMainProperties(70308, 0, 0, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
        ' Series 1 and 18 reach R70308 whatever the product type or glass. Patio doors of 2 to 5
        ' panels reach it only when the glass type is not internal blinds.
        If winProps.iSeriesID = 1 _
            OrElse winProps.iSeriesID = 18 _
            OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.PatioDoor2Panel _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) <> "Internal Blinds (Raise/Lower, TIlt)") _
            OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.PatioDoor3Panel _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) <> "Internal Blinds (Raise/Lower, TIlt)") _
            OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.PatioDoor4Panel _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) <> "Internal Blinds (Raise/Lower, TIlt)") _
            OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.PatioDoor5Panel _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) <> "Internal Blinds (Raise/Lower, TIlt)") Then

            rc = GetWindowInstructionValue_Case754_R70308(AssemblyID, InstructionID, rc, oRule, appProps, winProps, oAttributes)
        End If

        oRule.SetMainProperties(70306, 0, 0, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
        ' Matches only 2 to 4 panel patio doors with internal blinds, so a 5-panel door with
        ' blinds and a series other than 1 or 18 reaches neither this helper nor R70308. The two
        ' conditions are not exclusive: a series 1 or 18 patio door with blinds runs R70308 and
        ' then R70306. The blinds text, "TIlt" included, must match the one in the condition
        ' above, or a door could reach both helpers or neither.
        If (winProps.iPType = WeltaRia.ProductTypes.PatioDoor2Panel _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)") _
            OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.PatioDoor3Panel _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)") _
            OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.PatioDoor4Panel _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)") Then

            rc = GetWindowInstructionValue_Case754_R70306(AssemblyID, InstructionID, rc, oRule, appProps, winProps, oAttributes)
        End If


        ' Series 21 to 24 already received "S" or "B" above, and R89725 gets rc after any earlier
        ' helper has run.
        If winProps.iSeriesID = 21 _
                OrElse winProps.iSeriesID = 22 _
                OrElse winProps.iSeriesID = 23 _
                OrElse winProps.iSeriesID = 24 Then

            rc = GetWindowInstructionValue_Case754_R89725(AssemblyID, InstructionID, rc, oRule, appProps, winProps, oAttributes)

        End If

        oRule.SetMainProperties(90393, 0, 0, 0, 0, 0) 'For use with Add History Log Entry calls...whichever ones log separately
        ' Glass Type is checked regardless of series or product type. R90393 runs last and gets
        ' the output of every earlier step.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", _
                                         RuleVariableTypes.Username, _
                                         winProps.QV7_Glass_GlassTypeAnswer, _
                                         RuleSections.None, _
                                         "Glass", "Glass Type")) = "Prime LowE" Then

            rc = GetWindowInstructionValue_Case754_R90393(AssemblyID, InstructionID, rc, oRule, appProps, winProps, oAttributes)
        End If
        GetWindowInstructionValue_Case754 = rc

    End Function


#End Region

#Region "Grille Instruction Code"


#End Region

End Class 'GeneratedScript_BillOfMaterials
