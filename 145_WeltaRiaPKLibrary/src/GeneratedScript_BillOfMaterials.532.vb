Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.DataServices
Imports ZALDETIA.Foundation.Utility
Imports ZALDETIA.Data
Imports ZALDETIA.Services
Imports WeltaRia.SpecSheet
Imports WeltaRia.PKLibrary.DAConnection
Imports WeltaRia.PKLibrary.BOMFormulaLookup

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Auto-Generated Rule Methods "

    ''' <summary>
    ''' Always sets the part quantity to "2" and logs rule 67760; no answer or series is read.
    ''' </summary>
    Private Function GetWindowPartValue_Case434(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        ' SourceWindow must not be Nothing, because reading ParentWrapping is its first use
        ' and would throw.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Adotph = 282 (2)
        
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67760
        ' AddHistoryLogEntry - Standard operator: = 
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "2"
            returnValue = pStringValue
            ' The result and the logged literal are the same text, so the history shows
            ' exactly what was returned.
            AddHistoryLogEntryStandardValueRule(67760, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"2")
        
        End If
        

        Return returnValue
    End Function        

    ''' <summary>
    ''' Always sets the part quantity to "1" and logs rule 67674.
    ''' </summary>
    Private Function GetWindowPartValue_Case427(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Adotph = 283 (1)
        
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67674
        ' AddHistoryLogEntry - Standard operator: = 
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "1"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67674, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
        
        End If
        

        Return returnValue
    End Function        

    ''' <summary>
    ''' Quantity from series and panel-set answer. Rule 67679 gives "1" for series 1 with
    ''' "Exterior Only" or "Interior Only", for any series other than 1 and 18, and for series
    ''' 18 with a half door. Rule 67720 gives "2" for series 1 with "Exterior and Interior" and
    ''' for series 18 with a complete door. Any other answer for series 1 or 18 matches neither
    ''' rule.
    ''' </summary>
    Private Function GetWindowPartValue_Case425(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' AddHistoryLogEntry - Standard operator: = 
        Dim winProps As New WindowInfo_WNPV425(oWindow)

        ' SetMainProperties
        oRule.SetMainProperties(67679, 0, 0, 425, 0, 0)
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67679
        If (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.AnswerString, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.BaseProductType, "Unit Type", "Slider Panel Sets")) = "Exterior Only") OrElse _
           (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.AnswerString, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.BaseProductType, "Unit Type", "Slider Panel Sets")) = "Interior Only") OrElse _
           (Not (winProps.iSeriesID = 1) AndAlso Not (winProps.iSeriesID = 18)) OrElse _
           (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CompleteDoorAnswer", RuleVariableTypes.AnswerString, winProps.QV4_Frame_CompleteDoorAnswer, RuleSections.BaseProductType, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") OrElse _
           (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.AnswerString, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.BaseProductType, "Unit Type", "Slider Panel Sets")) = "Interior Only") Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "1"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67679, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(67720, 0, 0, 425, 0, 0)
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67720
        ' AddHistoryLogEntry - Standard operator: = 
        If (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.AnswerString, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.BaseProductType, "Unit Type", "Slider Panel Sets")) = "Exterior and Interior") OrElse _
           (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CompleteDoorAnswer", RuleVariableTypes.AnswerString, winProps.QV4_Frame_CompleteDoorAnswer, RuleSections.BaseProductType, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)") Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "2"
            ' Runs after rule 67679 and overwrites returnValue, so if both rules ever matched,
            ' this "2" would be the result.
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67720, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"2")
        End If
        

        ' Returns an empty string when neither rule matched, for example series 18 with a door
        ' answer other than the two listed.
        Return returnValue
    End Function        

    ''' <summary>
    ''' Like the method above but without a series 18 case: "1" for any series other than 1, and
    ''' for series 1 with "Exterior Only" or "Interior Only"; "2" for series 1 with "Exterior
    ''' and Interior".
    ''' </summary>
    Private Function GetWindowPartValue_Case426(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' AddHistoryLogEntry - Standard operator: = 
        Dim winProps As New WindowInfo_WNPV426(oWindow)

        ' SetMainProperties
        oRule.SetMainProperties(67680, 0, 0, 426, 0, 0)
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67680
        If (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.AnswerString, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.BaseProductType, "Unit Type", "Slider Panel Sets")) = "Exterior Only") OrElse _
           (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.AnswerString, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.BaseProductType, "Unit Type", "Slider Panel Sets")) = "Interior Only") OrElse _
           Not (winProps.iSeriesID = 1) Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "1"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67680, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(67721, 0, 0, 426, 0, 0)
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67721
        ' AddHistoryLogEntry - Standard operator: = 
        If winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SliderPanelSetsAnswer", RuleVariableTypes.AnswerString, winProps.QV2_UnitType_SliderPanelSetsAnswer, RuleSections.BaseProductType, "Unit Type", "Slider Panel Sets")) = "Exterior and Interior" Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "2"
            ' Overwrites any "1" set above. The two conditions cannot both hold for one
            ' answer, so the order only matters if they are changed.
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67721, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"2")
        End If
        

        ' Series 1 with any other panel-set answer returns an empty string.
        Return returnValue
    End Function        

    ''' <summary>
    ''' Always sets the part quantity to "1" and logs rule 67683.
    ''' </summary>
    Private Function GetWindowPartValue_Case403(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Adotph = 274 (1)
        
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67683
        ' AddHistoryLogEntry - Standard operator: = 
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "1"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67683, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
        
        End If
        

        Return returnValue
    End Function        

    ''' <summary>
    ''' Always sets the part quantity to "1" and logs rule 67730.
    ''' </summary>
    Private Function GetWindowPartValue_Case428(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Adotph = 304 (1)
        
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67730
        ' AddHistoryLogEntry - Standard operator: = 
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "1"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67730, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
        
        End If
        

        Return returnValue
    End Function        

    ''' <summary>
    ''' Always sets the part quantity to "2" and logs rule 67731.
    ''' </summary>
    Private Function GetWindowPartValue_Case430(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Adotph = 282 (2)
        
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67731
        ' AddHistoryLogEntry - Standard operator: = 
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "2"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67731, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"2")
        
        End If
        

        Return returnValue
    End Function        

    ''' <summary>
    ''' Branches on the lock type. Any lock other than "Lift &amp; Slide Handle" gives quantity
    ''' "1" (rule 67546). "Lift &amp; Slide Handle" defers to the custom condition AcI631Cmo
    ''' inside R88158.
    ''' </summary>
    Private Function GetWindowPartValue_Case421(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim attributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' One winProps instance is passed to every helper, so the cached AcI631Cmo result is
        ' shared by all of them within this call.
        Dim winProps As New WindowInfo_WNPV421(oWindow)
        ' Common lookup method attributes... 
        attributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        
        
        ' SetMainProperties
        oRule.SetMainProperties(88157, 0, 0, 0, 0, 0)
        ' This test and the next compare the same answer with opposite outcomes, so for a
        ' given answer exactly one of R88157 and R88158 runs.
        If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.AnswerString, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.BaseProductType, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            returnValue = GetWindowPartValue_Case421_R88157(AssemblyID, PartID, returnValue, oRule, winProps, attributes)
        End If
        
        
        ' SetMainProperties
        oRule.SetMainProperties(88158, 0, 0, 0, 0, 0)
        ' SetMainProperties was called again just above, so oRule carries rule 88158 while
        ' this answer is read.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.AnswerString, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.BaseProductType, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            returnValue = GetWindowPartValue_Case421_R88158(AssemblyID, PartID, returnValue, oRule, winProps, attributes)
        End If
        
        Return returnValue
    End Function        
    ''' <summary>
    ''' Discards the incoming rc and always returns "1", logged as rule 67546.
    ''' </summary>
    Private Function GetWindowPartValue_Case421_R88157(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPV421, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If True Then
            ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67546
            ' AddHistoryLogEntry - Standard operator: = 
            If True Then
                ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
                Dim pStringValue As String = "1"
                rc = pStringValue
                AddHistoryLogEntryStandardValueRule(67546, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
            
            End If
            

        End If
        
        Return rc
    End Function

    ''' <summary>
    ''' Picks R88366 when the custom condition AcI631Cmo holds and R88368 otherwise. Each branch
    ''' fully replaces rc.
    ''' </summary>
    Private Function GetWindowPartValue_Case421_R88158(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPV421, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String
        
        ' Cache the custom condition attribute called AcI631Cmo so we only need to call the function the first time the attribute is used
        If winProps.CFNotSet_AcI631Cmo Then
            ' CustomCondition is called only while the NotSet flag is still true. The flag is
            ' then cleared so that later tests reuse the stored result.
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        
        If winProps.CF_AcI631Cmo Then
            rc = GetWindowPartValue_Case421_R88366(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        
        ' Cache the custom condition attribute called AcI631Cmo so we only need to call the function the first time the attribute is used
        If winProps.CFNotSet_AcI631Cmo Then
            ' The flag was cleared above, so this block finds the cached value and does not
            ' call CustomCondition a second time.
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        
        ' This is the negation of the earlier test on the same cached value, so exactly one of
        ' R88366 and R88368 runs.
        If Not winProps.CF_AcI631Cmo Then
            rc = GetWindowPartValue_Case421_R88368(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        
        Return rc
    End Function

    ''' <summary>
    ''' Derives the quantity from the overall width. It subtracts 4.1875, applies adjustments
    ''' that depend on the base product type, then adds 0.125, divides by 146 and multiplies by
    ''' 1.15. Each step parses rc, applies one operation in Single precision and writes rc back
    ''' as text. For example, a width of 150 with no type adjustment gives 150 - 4.1875 =
    ''' 145.8125, then + 0.125 = 145.9375, then / 146 = about 0.99957, then * 1.15 = about
    ''' 1.1495.
    ''' </summary>
    Private Function GetWindowPartValue_Case421_R88366(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPV421, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String
        
        ' Expected to have a lot of variable variables... specify single precision floating-point variables
        Dim sSourceValue As Single = 0.0F, sResultValue As Single = 0.0F
        
        ' Each step first holds its operand in _lookupValue; the first step holds the custom
        ' width value here.
        Dim _lookupValue As String = String.Empty
        
        
        ' BOM CUSTOM VALUE
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            _lookupValue = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(oAttributes))
            ' rc starts as the raw text from GetOverallWidth, and every later step depends on
            ' it parsing as a number.
            rc = _lookupValue
            AddHistoryLogEntryCustomFunctionRule(88159, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty, "GetOverallWidth")
        
        End If
        
        
        ' SetMainProperties
        oRule.SetMainProperties(88160, 0, 0, 421, 0, 0)
        ' Common operator is: - 
        ' Extract raw values into variables
        If True Then
        
            ' Applies to every base product type, and it runs before any type-specific step,
            ' so all adjustments act on the width less 4.1875.
            _lookupValue = "4.1875"
            ' If rc does not parse, the step is skipped. An empty rc becomes an error message,
            ' and a non-empty non-numeric rc is left as it is.
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "subtraction" and get a string value per data type for Single...
                    sSourceValue = sSourceValue - sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    ' Reached only when the operand itself fails to parse. rc is then replaced
                    ' by that operand instead of being combined with it.
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    ' The error text is neither empty nor numeric, so every later step leaves
                    ' it unchanged and it becomes the returned value.
                    rc = String.Format(m_sError, "88160", "subtract from")
                End If
            End If
            
            ' The history entry is written even when the arithmetic was skipped, so the log
            ' can record an operation that did not change rc.
            AddHistoryLogEntryStandardValueRule(88160, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Subtract, BomHistoryTargets.PartQty,"4.1875")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88161, 0, 0, 421, 0, 0)
        ' Common operator is: + 
        ' Extract raw values into variables
        If winProps.iBasePType = ProductTypes.BasePTypeWidow38 Then
        
            ' Only for BasePTypeWidow38, which has no division step below, so its result is
            ' (width - 4.1875 + 3.125 + 0.125) / 146 * 1.15.
            _lookupValue = "3.125"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "addition" and get a string value per data type for Single...
                    sSourceValue = sSourceValue + sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88161", "add to")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88161, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Add, BomHistoryTargets.PartQty,"3.125")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88163, 0, 0, 421, 0, 0)
        ' Common operator is: + 
        ' Extract raw values into variables
        If winProps.iBasePType = ProductTypes.BasePTypeWindowFH6 Then
        
            ' BasePTypeWindowFH6 matches twice: this addition and the division by 4 further
            ' down. Because of the order, it gets (width - 4.1875 + 2.5625) / 4 and not width
            ' - 4.1875 + 2.5625 / 4.
            _lookupValue = "2.5625"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "addition" and get a string value per data type for Single...
                    sSourceValue = sSourceValue + sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88163", "add to")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88163, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Add, BomHistoryTargets.PartQty,"2.5625")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88162, 0, 0, 421, 0, 0)
        ' Common operator is: - 
        ' Extract raw values into variables
        If winProps.iBasePType = ProductTypes.BasePTypeDoorG1SS Then
        
            ' BasePTypeDoorG1SS subtracts 3.125, where BasePTypeWidow38 above adds the same
            ' amount.
            _lookupValue = "3.125"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "subtraction" and get a string value per data type for Single...
                    sSourceValue = sSourceValue - sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88162", "subtract from")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88162, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Subtract, BomHistoryTargets.PartQty,"3.125")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88164, 0, 0, 421, 0, 0)
        ' Common operator is: / 
        ' Extract raw values into variables
        If winProps.iBasePType = ProductTypes.BasePTypeWidow35 Then
        
            ' The divisors 2, 3, 4 and 146 are non-zero literals, so no division step here can
            ' divide by zero.
            _lookupValue = "2"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "division" and get a string value per data type for Single...
                    sSourceValue = sSourceValue / sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88164", "divide by")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88164, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Divide, BomHistoryTargets.PartQty,"2")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88165, 0, 0, 421, 0, 0)
        ' Common operator is: / 
        ' Extract raw values into variables
        If winProps.iBasePType = ProductTypes.BasePTypeWindowFH53 Then
        
            ' For BasePTypeWindowFH53 the value is (width - 4.1875) / 3 before the common
            ' steps below.
            _lookupValue = "3"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "division" and get a string value per data type for Single...
                    sSourceValue = sSourceValue / sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88165", "divide by")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88165, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Divide, BomHistoryTargets.PartQty,"3")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88166, 0, 0, 421, 0, 0)
        ' Common operator is: / 
        ' Extract raw values into variables
        If winProps.iBasePType = ProductTypes.BasePTypeWindowFH6 Then
        
            ' Runs after the +2.5625 step for the same type, which gives the grouping
            ' described there.
            _lookupValue = "4"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "division" and get a string value per data type for Single...
                    sSourceValue = sSourceValue / sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88166", "divide by")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88166, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Divide, BomHistoryTargets.PartQty,"4")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88168, 0, 0, 0, 0, 0)
        ' Common operator is: + 
        ' Extract raw values into variables
        If True Then
        
            ' From here on the steps apply to every type, after all type-specific adjustments,
            ' so the 0.125 is added to the already divided value.
            _lookupValue = "0.125"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "addition" and get a string value per data type for Single...
                    sSourceValue = sSourceValue + sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88168", "add to")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88168, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Add, BomHistoryTargets.PartQty,"0.125")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88169, 0, 0, 0, 0, 0)
        ' Common operator is: / 
        ' Extract raw values into variables
        If True Then
        
            ' The order of the last three steps fixes the result: ((x + 0.125) / 146) * 1.15.
            ' Moving the addition after the division would add a full 0.125 to the final
            ' quantity.
            _lookupValue = "146"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "division" and get a string value per data type for Single...
                    sSourceValue = sSourceValue / sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88169", "divide by")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88169, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Divide, BomHistoryTargets.PartQty,"146")
        
        End If
        
        ' SetMainProperties
        oRule.SetMainProperties(88170, 0, 0, 0, 0, 0)
        ' Common operator is: * 
        ' Extract raw values into variables
        If True Then
        
            ' Multiplication is last, so the whole quantity is scaled by 1.15.
            _lookupValue = "1.15"
            If FormatAsSingle(rc, sSourceValue) Then
                If FormatAsSingle(_lookupValue, sResultValue) Then
                    ' Perform "multiplication" and get a string value per data type for Single...
                    sSourceValue = sSourceValue * sResultValue
                    rc = SingleToString(sSourceValue)
                Else
                    rc = _lookupValue
                End If
            Else
                ' Make sure we do not do a look-up if the value is already set but the source is not numeric
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88170", "multiply by")
                End If
            End If
            
            AddHistoryLogEntryStandardValueRule(88170, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Multiply, BomHistoryTargets.PartQty,"1.15")
        
        End If
        
        ' Returns either the computed number as text, the error message, or the unparsed width
        ' text.
        Return rc
    End Function

    ''' <summary>
    ''' Discards the incoming rc and always returns "1", logged as rule 88365.
    ''' </summary>
    Private Function GetWindowPartValue_Case421_R88368(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPV421, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If True Then
            ' AddHistoryLogEntry - Back-up list... needed for Parts List - 88365
            ' AddHistoryLogEntry - Standard operator: = 
            If True Then
                ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
                Dim pStringValue As String = "1"
                rc = pStringValue
                AddHistoryLogEntryStandardValueRule(88365, rc, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
            
            End If
            

        End If
        
        Return rc
    End Function

    ''' <summary>
    ''' Always sets the part quantity to "2" and logs rule 67547.
    ''' </summary>
    Private Function GetWindowPartValue_Case423(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Adotph = 282 (2)
        
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67547
        ' AddHistoryLogEntry - Standard operator: = 
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "2"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67547, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"2")
        
        End If
        

        Return returnValue
    End Function        

    ''' <summary>
    ''' Starts from quantity "2" (rule 67548) and lowers it to "1" when the lock type is "Lift
    ''' &amp; Slide Handle" (rule 86344).
    ''' </summary>
    Private Function GetWindowPartValue_Case424(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim returnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' AddHistoryLogEntry - Standard operator: = 
        Dim winProps67548 As New WindowInfo_WNPV424(oWindow)
        ' AddHistoryLogEntry - Back-up list... needed for Parts List - 67548
        ' AddHistoryLogEntry - Standard operator: = 
        If True Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "2"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(67548, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"2")
        
        End If
        
        ' Adotph = 414 (2)
        
        ' SetMainProperties
        oRule.SetMainProperties(86344, 0, 0, 424, 0, 0)
        ' Must stay after the unconditional "2", because it works by overwriting that value.
        ' If the order were swapped, the result would always be "2".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.AnswerString, winProps67548.QV2_Hardware_LockTypeAnswer, RuleSections.BaseProductType, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            ' Create a String based on the CoreRule. TargetPropertyLevel = 3 
            Dim pStringValue As String = "1"
            returnValue = pStringValue
            AddHistoryLogEntryStandardValueRule(86344, returnValue, AssemblyID,-1,PartID,-1, BomHistoryActions.Set, BomHistoryTargets.PartQty,"1")
        
        End If
        

        ' Never empty, because the first rule always sets a value.
        Return returnValue
    End Function        

#End Region ' Auto-Generated Rule Methods

End Class
