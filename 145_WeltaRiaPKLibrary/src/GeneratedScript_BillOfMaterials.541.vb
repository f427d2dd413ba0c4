Imports ZALDETIA.DataServicesCore.UnitOfWork
Imports WeltaRia.ApplicationServer
Imports WeltaRia.BusinessLogicPlugins
Imports WeltaRia.Configuration
Imports WeltaRia.DataView
Imports WeltaRia.EnumerationServices
Imports WeltaRia.RulesEngine
Imports WeltaRia.PriceClasses
Imports WeltaRia.PartClasses
Imports WeltaRia.PkDataContext
Imports WeltaRia.ProductClasses


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region " Generated Functions "

#Region " Generated Functions For GetWindowPartValue - Case 390 "

    ''' <summary>
    ''' Adds to the incoming part value by frame height. rc is passed ByVal, so the result reaches
    ''' the caller only through the return value, and callers must assign it back.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75831(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempString As String = String.Empty
        Dim fRulePartValue, fFunctionGeneratedValue As Single
        fRulePartValue = 0
        fFunctionGeneratedValue = 0

        'Please see the primary table storing this rule for the orginal comments entered by the user
        'When entering new script code DO NOT remove or edit the comments: they are linked to the script code
        '--When Case 390 /- Integra Window /--  
        If winProps.CFNotSet_isCallFrameHeight6 Then
            ' CustomCondition runs once per window. Its result is cached in CF_isCallFrameHeight6
            ' and the CFNotSet_ flag is then cleared, so later rules read the cached value. The
            ' flag is cleared only after the result is stored. If CustomCondition throws, the
            ' condition is evaluated again next time rather than being read as False.
            winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight6 = False
        End If
        Dim bRuleCondition As Boolean = winProps.CF_isCallFrameHeight6
        If Not bRuleCondition Then
            ' Heights are tested in the order 6, 6.8, 6.10 and stop at the first match. When an
            ' earlier height is true, the later conditions are neither evaluated nor cached here.
            ' Their CFNotSet_ flags stay set for any other rule that needs them.
            If winProps.CFNotSet_isCallFrameHeight68 Then
                winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight68 = False
            End If
            bRuleCondition = winProps.CF_isCallFrameHeight68
        End If
        If Not bRuleCondition Then
            If winProps.CFNotSet_isCallFrameHeight610 Then
                winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameHeight610 = False
            End If
            bRuleCondition = winProps.CF_isCallFrameHeight610
        End If
        ' A single 45 is added no matter how many of the three heights match, because the three
        ' tests only feed one Boolean.
        If bRuleCondition Then ' " IsCallFrameHeight(6-7.10)

            'ADD FUNCTION GENERATED VALUE

            '--Add 45 to the current value--
            'FunctionGenerated->Number("Value",45,"Add to","")

            sTempString = "45"
            ' There are three outcomes. A numeric rc gets the amount added. An empty rc becomes
            ' the m_sError message for rule 75830. Non-empty text that does not parse passes
            ' through unchanged. Example: rc "100" becomes "145".
            If FormatAsSingle(rc, fRulePartValue) Then
                ' The literal is expected to parse, so the Else below runs only if FormatAsSingle
                ' rejects it. In that case rc becomes "45" and the earlier value is dropped.
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    ' The sum is done in Single, which keeps about seven significant digits. Whole
                    ' numbers up to 16,777,216 stay exact, so the lengths added here do not drift.
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    ' Only an empty rc is replaced by the error text. The history entry below is
                    ' still written with whatever rc now holds, error text included. The error and
                    ' the log both use id 75830, so keep them matched when editing.
                    rc = String.Format(m_sError, "75830", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(75830, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "45")
        End If

        ' This test is independent of the 6 to 6.10 block, so when both match their amounts stack.
        ' Example: "100" becomes "145" and then "205".
        If winProps.CFNotSet_isCallFrameHeight8 Then
            winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameHeight8 = False
        End If
        ' The 8 condition is cached separately from 6 to 6.10. Evaluating it here does not depend
        ' on whether the block above matched.
        If winProps.CF_isCallFrameHeight8 Then ' "IsCallFrameHeight(8)"

            'ADD FUNCTION GENERATED VALUE

            '--Add 60 to the current value--
            'FunctionGenerated->Number("Value",60,"Add to","")

            sTempString = "60"
            ' Same three outcomes as the height block above. An empty rc reports rule 75832
            ' instead.
            If FormatAsSingle(rc, fRulePartValue) Then
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75832", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(75832, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "60")
        End If


        ' rc may come back as a number, as the error text, or as non-numeric text left untouched.
        Return rc
    End Function


    ''' <summary>
    ''' Adds 900 to the part value only for series 19. Every other series returns rc unchanged and
    ''' writes no history entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R76118(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempString As String = String.Empty
        Dim fRulePartValue, fFunctionGeneratedValue As Single
        fRulePartValue = 0
        fFunctionGeneratedValue = 0

        'Please see the primary table storing this rule for the orginal comments entered by the user
        'When entering new script code DO NOT remove or edit the comments: they are linked to the script code
        '--When Case 390 /- Integra Window /--  
        If winProps.iSeriesID = 19 Then ' "SeriesID = 19"

            'ADD FUNCTION GENERATED VALUE

            '--Add 900 to the current value--
            'FunctionGenerated->Number("Value",900,"Add to","")

            sTempString = "900"
            ' Example: rc "300" becomes "1200". An empty rc becomes the error for rule 76117,
            ' which is also the id logged below.
            If FormatAsSingle(rc, fRulePartValue) Then
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "76117", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(76117, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "900")
        End If


        Return rc
    End Function


    ''' <summary>
    ''' Dispatches on the Interior PVC J Trim answer. Each test is preceded by SetMainProperties
    ''' with that sub-rule's id, so CSRuleVariableValue receives oRule already set for it. Keep each
    ''' pair together when reordering.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75859(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' The answer is compared with "3 sides" here and "4 Sides" below, spelled exactly as
        ' written. A given answer can match at most one of them.
        oRule.SetMainProperties(75861, 0, 0, 0, 0, 0) 'GetWindowPartValue("Lookup Frame Part Lengths", 390, 75859)
        'check if the rule's base condition or previous asserted columns is true
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.Answer, winProps.QV23_Frame_InteriorPVCJTrim34Answer, RuleSections.Frame, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "3 sides" Then
            'as determined the base condition or one of the previous asserted columns to be true
            rc = GetWindowPartValue_Case390_R75861(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If ' "IW - J Trim (0.75"")=3 sides"

        ' oRule is set again because R75861 may have run with the same oRule object.
        oRule.SetMainProperties(75862, 0, 0, 0, 0, 0) 'GetWindowPartValue("Lookup Frame Part Lengths", 390, 75859)
        'check if the rule's base condition or previous asserted columns is true
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_Frame_InteriorPVCJTrim34Answer", RuleVariableTypes.Answer, winProps.QV23_Frame_InteriorPVCJTrim34Answer, RuleSections.Frame, "Frame", "Interior PVC ""J"" Trim 3/4""")) = "4 Sides" Then
            'as determined the base condition or one of the previous asserted columns to be true
            rc = GetWindowPartValue_Case390_R75862(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If ' "IW - J Trim (0.75"")=4 Sides"


        Return rc
    End Function


    ''' <summary>
    ''' Sets, rather than adds, the 3-sided J-trim length by frame width range. The blocks run top
    ''' to bottom and each overwrites rc, so when several ranges match, the last matching block
    ''' decides the value. When no range matches, rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75861(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempString As String = String.Empty
        'Please see the primary table storing this rule for the orginal comments entered by the user
        'When entering new script code DO NOT remove or edit the comments: they are linked to the script code
        '--When Case 390 /- Integra Window /--  
        If winProps.CFNotSet_isCallFrameWidth07 Then
            ' CF_isCallFrameWidth07 is shared with R75862 and R75856. Whichever of them runs first
            ' for this window makes the CustomCondition call, and the others reuse the result.
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        ' Logged as Moved rather than Added because rc is replaced, not summed.
        If winProps.CF_isCallFrameWidth07 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >120<
            'IWTJTRIM - >120<
            sTempString = "120"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75858, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "120")
        End If


        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        If winProps.CF_isCallFrameWidth78 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >150<
            'IWTJTRIM - >150<
            sTempString = "150"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75863, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "150")
        End If


        If winProps.CFNotSet_isCallFrameWidth89 Then
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        If winProps.CF_isCallFrameWidth89 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >180<
            'IWTJTRIM - >180<
            sTempString = "180"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75864, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "180")
        End If


        ' Aluminum frames need width 9-10, and Vinyl frames use 0-10. Any other product type never
        ' matches this block. isCallFrameWidth910 is only evaluated and cached for Aluminum, and
        ' isCallFrameWidth010 only for Vinyl.
        Dim bRuleCondition As Boolean = (winProps.iBasePType = ProductTypes.Aluminum)
        If bRuleCondition Then
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
            bRuleCondition = winProps.CF_isCallFrameWidth910
        End If
        ' For an Aluminum product whose 9-10 test fails, the Vinyl test is also false, because
        ' iBasePType cannot be both. The block is then skipped.
        If Not bRuleCondition Then
            bRuleCondition = (winProps.iBasePType = ProductTypes.Vinyl)
            If bRuleCondition Then
                If winProps.CFNotSet_isCallFrameWidth010 Then
                    winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallFrameWidth010 = False
                End If
                bRuleCondition = winProps.CF_isCallFrameWidth010
            End If
        End If
        ' This block follows the narrower ranges. On a Vinyl frame where isCallFrameWidth(0-10) is
        ' true, it replaces any 120, 150 or 180 set above with 210. The 10-12 block below can
        ' still replace it with 240.
        If bRuleCondition Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >210<
            'IWTJTRIM - >210<
            sTempString = "210"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75865, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "210")
        End If


        ' As the last block, 10-12 wins over every earlier range when it matches.
        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        If winProps.CF_isCallFrameWidth1012 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >240<
            'IWTJTRIM - >240<
            sTempString = "240"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75866, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "240")
        End If


        Return rc
    End Function


    ''' <summary>
    ''' Same width ranges and order as R75861, with the 4-sided lengths. The cached CF_ values from
    ''' whichever rule ran first for this window are reused here.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75862(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempString As String = String.Empty
        'Please see the primary table storing this rule for the orginal comments entered by the user
        'When entering new script code DO NOT remove or edit the comments: they are linked to the script code
        '--When Case 390 /- Integra Window /--  
        If winProps.CFNotSet_isCallFrameWidth07 Then
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        ' Set, not added. A later matching range overwrites this 150.
        If winProps.CF_isCallFrameWidth07 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >150<
            sTempString = "150"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75934, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "150")
        End If


        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        If winProps.CF_isCallFrameWidth78 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >188<
            sTempString = "188"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75936, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "188")
        End If


        If winProps.CFNotSet_isCallFrameWidth89 Then
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        If winProps.CF_isCallFrameWidth89 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >225<
            sTempString = "225"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75941, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "225")
        End If


        ' Same product split as the 3-sided rule. Aluminum uses width 9-10, Vinyl uses 0-10, and
        ' other types skip the block.
        Dim bRuleCondition As Boolean = (winProps.iBasePType = ProductTypes.Aluminum)
        If bRuleCondition Then
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
            bRuleCondition = winProps.CF_isCallFrameWidth910
        End If
        If Not bRuleCondition Then
            bRuleCondition = (winProps.iBasePType = ProductTypes.Vinyl)
            If bRuleCondition Then
                If winProps.CFNotSet_isCallFrameWidth010 Then
                    winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallFrameWidth010 = False
                End If
                bRuleCondition = winProps.CF_isCallFrameWidth010
            End If
        End If
        ' On Vinyl with isCallFrameWidth(0-10) true, this 263 replaces any of 150, 188 or 225 set
        ' above. Only the 10-12 block can still change it, to 300.
        If bRuleCondition Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >263<
            sTempString = "263"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75942, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "263")
        End If


        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        If winProps.CF_isCallFrameWidth1012 Then
            ' if there is a value to report
            'ACTION - REPORT VALUE IN BOM SUMMARY
            'Please see the primary table storing this rule for the orginal comments entered by the user
            'IWTENT - >300<
            sTempString = "300"
            'SET TO REPORT THE VALUE ONLY
            rc = sTempString

            'HISTORY LOGGING - LOG VALUE MOVED FROM PART

            AddHistoryLogEntryStandardValueRule(75943, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Moved, BomHistoryTargets.PartValue, "300")
        End If


        Return rc
    End Function


    ''' <summary>
    ''' Dispatches on the brickmould answer. The null-or-empty test guards the StartsWith and
    ''' IndexOf calls on that text. CSRuleVariableValue is called twice, so the guard holds only
    ''' while both calls return the same text.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R73945(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Sets oRule to the PVC sub-rule before its answer is read.
        oRule.SetMainProperties(75856, 0, 0, 0, 0, 0) 'GetWindowPartValue("Lookup Frame Part Lengths", 390, 73945)
        'check if the rule's base condition or previous asserted columns is true
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")).StartsWith("PVC Brickmould", StringComparison.InvariantCultureIgnoreCase) Then
            'as determined the base condition or one of the previous asserted columns to be true
            rc = GetWindowPartValue_Case390_R75856(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If ' "PVC Brickmould"

        ' oRule is set again because R75856 may have run with the same oRule object.
        oRule.SetMainProperties(75851, 0, 0, 0, 0, 0) 'GetWindowPartValue("Lookup Frame Part Lengths", 390, 73945)
        'check if the rule's base condition or previous asserted columns is true
        If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin")).IndexOf("Wood Brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            'as determined the base condition or one of the previous asserted columns to be true
            rc = GetWindowPartValue_Case390_R75851(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If ' "Wood Brickmould"


        Return rc
    End Function


    ''' <summary>
    ''' Adds the brickmould length by width range. Unlike the J-trim rules, these blocks add, so
    ''' every matching range adds its amount. Example: rc "0" on Vinyl, with widths 0-7 and 0-10
    ''' both true, becomes "720" and then "1980".
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R75856(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempString As String = String.Empty
        Dim fRulePartValue, fFunctionGeneratedValue As Single
        fRulePartValue = 0
        fFunctionGeneratedValue = 0

        'Please see the primary table storing this rule for the orginal comments entered by the user
        'When entering new script code DO NOT remove or edit the comments: they are linked to the script code
        '--When Case 390 /- Integra Window /--  
        If winProps.CFNotSet_isCallFrameWidth07 Then
            winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth07 = False
        End If
        ' Example: rc "0" becomes "720". An empty rc becomes the error for rule 75844, which is
        ' the same id logged below.
        If winProps.CF_isCallFrameWidth07 Then

            'ADD FUNCTION GENERATED VALUE

            '--Add 720 to the current value--
            'FunctionGenerated->Number("Value",720,"add to","")

            sTempString = "720"
            ' A numeric rc is summed. An empty rc is replaced by the error text. Other non-numeric
            ' text passes through unchanged but is still logged as Added.
            If FormatAsSingle(rc, fRulePartValue) Then
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75844", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(75844, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "720")
        End If


        If winProps.CFNotSet_isCallFrameWidth78 Then
            winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth78 = False
        End If
        ' Independent of the 0-7 block, so on overlapping matches 900 is added on top of 720.
        If winProps.CF_isCallFrameWidth78 Then

            'ADD FUNCTION GENERATED VALUE

            '--Add 900 to the current value--
            'FunctionGenerated->Number("Value",900,"add to","")

            sTempString = "900"
            If FormatAsSingle(rc, fRulePartValue) Then
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75977", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(75977, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "900")
        End If


        If winProps.CFNotSet_isCallFrameWidth89 Then
            winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth89 = False
        End If
        ' Example: rc "500" becomes "1580". An empty rc reports rule 75847.
        If winProps.CF_isCallFrameWidth89 Then

            'ADD FUNCTION GENERATED VALUE

            '--Add 1080 to the current value--
            'FunctionGenerated->Number("Value",1080,"add to","")

            sTempString = "1080"
            If FormatAsSingle(rc, fRulePartValue) Then
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75847", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(75847, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "1080")
        End If


        ' Same product split as the J-trim rules. Aluminum needs 9-10, Vinyl uses 0-10, and other
        ' types add nothing here.
        Dim bRuleCondition As Boolean = (winProps.iBasePType = ProductTypes.Aluminum)
        If bRuleCondition Then
            If winProps.CFNotSet_isCallFrameWidth910 Then
                winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isCallFrameWidth910 = False
            End If
            bRuleCondition = winProps.CF_isCallFrameWidth910
        End If
        ' Reached for Aluminum only when the 9-10 test failed. In that case the Vinyl test is
        ' false and the block adds nothing.
        If Not bRuleCondition Then
            bRuleCondition = (winProps.iBasePType = ProductTypes.Vinyl)
            If bRuleCondition Then
                If winProps.CFNotSet_isCallFrameWidth010 Then
                    winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_isCallFrameWidth010 = False
                End If
                bRuleCondition = winProps.CF_isCallFrameWidth010
            End If
        End If
        ' On Vinyl, any width for which isCallFrameWidth(0-10) is true adds 1260 on top of
        ' whatever narrower ranges already added.
        If bRuleCondition Then

            'ADD FUNCTION GENERATED VALUE

            '--Add 1260 to the current value--
            'FunctionGenerated->Number("Value",1260,"add to","")

            sTempString = "1260"
            If FormatAsSingle(rc, fRulePartValue) Then
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75909", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(75909, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "1260")
        End If


        If winProps.CFNotSet_isCallFrameWidth1012 Then
            winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isCallFrameWidth1012 = False
        End If
        ' Runs after the 0-10 block, so a Vinyl frame that matches both gets 1260 plus 1440.
        ' Example: "0" becomes "2700".
        If winProps.CF_isCallFrameWidth1012 Then

            'ADD FUNCTION GENERATED VALUE

            '--Add 1440 to the current value--
            'FunctionGenerated->Number("Value",1440,"add to","")

            sTempString = "1440"
            If FormatAsSingle(rc, fRulePartValue) Then
                If FormatAsSingle(sTempString, fFunctionGeneratedValue) Then
                    'both the Rule Part Value and the Function Generated Value convert to singles
                    'add the values and convert back to a string to become the next stage of the process
                    fRulePartValue = fRulePartValue + fFunctionGeneratedValue
                    rc = SingleToString(fRulePartValue)
                Else
                    'RulePartValue converts to a single but FunctionGeneratedValue does not
                    'pass the value through as a new default
                    rc = sTempString
                End If 'check for FunctionGeneratedValue conversion to a single
            Else
                'if the Rule Part Value has been explicitly given a length of zero  HERE
                'then it can be assumed that this was intentional and the value passed will be zero
                'if the Rule Part Value has not been explicitly set to a length of zero  HERE
                'then it can be assumed that a problem was encountered in the calculation of the
                'the intermediate values and therefore no value should be passed
                'RulePartValue is NOT currently formatted as a single -- report the error
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "75910", "add to")
                End If
            End If 'check for RulePartValue conversion to a single
            'log this addition to the part value

            'HISTORY LOGGING

            AddHistoryLogEntryStandardValueRule(75910, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartValue, "1440")
        End If


        Return rc
    End Function


#End Region

#End Region

End Class
