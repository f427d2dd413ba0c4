' Computes part-number strings for window parts in a bill of materials, with one function for each
' case number: 480, 481, 470, 471 and 473. Each case function first builds a BOMRule that carries
' the window, its parent wrapping and its grille app. It then wraps the window in a case-specific
' WindowInfo object and picks fixed text fragments, or appends them, according to series ID,
' assembly ID and questionnaire answers. After each fragment is assigned or appended, a history
' entry is written with the rule number, the running value, the assembly ID and the part ID. Cases
' 481 and 473 hand their work to helper functions named by rule number, which pass the running
' string rc along and return it. The case 473 helpers share custom-condition results cached on the
' WindowInfo_WNPC473 object, so the first helper to evaluate a condition stores the result for the
' helpers that run after it.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.PKLibrary.Quoting
Imports WeltaRia.PKLibrary.Extensions


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds the case 480 part number in four stages. First it sets a series prefix, then appends
    ''' a base color code from a lookup followed by VVTR. After that it may append MO and then FX,
    ''' depending on the assembly ID and the operating-panel answer. For example, series 21 with
    ''' assembly 127 and the answer "Left Operating Panel (Exterior View)" gives "AV__" followed by
    ''' the lookup result, then "VVTR", then "MO".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case480(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case480"
        Dim thisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim win As WeltaRia.AWindow
        Dim iParent As WeltaRia.MIREVELWrapping
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim returnValue As String = String.Empty
        'general used variables: thisGrilleApp, oRule, win, iParent
        'pt numbers and decription variables : result and history records - variable Value and Result
        win = SourceWindow
        ' The window, wrapping and grille app are stored on one rule object. That object is reused
        ' for every block below; SetMainProperties gives it a new rule number before each
        ' conditional test.
        wrapping = win.ParentWrapping()
        thisGrilleApp = win.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = win
        oRule.Wrapping = wrapping
        oRule.GrilleApp = thisGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes

        Dim strQuery As String = String.Empty
        Dim strTemp As String = ""
        ' The case-specific window info supplies the series ID, the product type and the base
        ' color and operating-panel answers that are read below.
        Dim WindowProperty As New WindowInfo_WNPC480(win)

        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        '--------------------------------  This BOM WINDOW PART Case is for PRODUCT LINES  -----------------------
        '--------------------------------------             SERIES 4000                   ------------------------- 
        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        'Case 480 - Base PVC - Base Color Code Language. This case will handle Slider,Double Hung and Picture Plane 
        'and will apply to all part numbers and qualifiers.
        'A more specifc case should apply to each trim type due to the parts being different.
        '---------------------------------------------------------------------------------------------------------
        If (WindowProperty.iSeriesID <> 21 And WindowProperty.iSeriesID <> 22 And WindowProperty.iSeriesID <> 23 And WindowProperty.iSeriesID <> 24) Then
            ' The prefix is assigned rather than appended, so it always starts the returned value,
            ' and returnValue is empty before this point anyway.
            strTemp = "RV__"
            returnValue = strTemp
            AddHistoryLogEntryStandardValueRule(88746, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "RV__")
        End If
        ' The two series tests are complements, so exactly one of RV__ or AV__ is assigned and
        ' written to the history log.
        If (WindowProperty.iSeriesID = 21 Or WindowProperty.iSeriesID = 22 Or WindowProperty.iSeriesID = 23 Or WindowProperty.iSeriesID = 24) Then
            strTemp = "AV__"
            returnValue = strTemp
            AddHistoryLogEntryStandardValueRule(88748, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "AV__")
        End If

        '------------------------------------------------------------------------------------------------------------
        'Case 480 - Base PVC - Base Color Code
        'This case will handle Slider,Double Hung and Picture Plane and will apply to all part numbers and qualifiers.
        'A more specifc case should apply to each trim type due to the parts being different.
        '------------------------------------------------------------------------------------------------------------
        oRule.SetMainProperties(69216, 0, 0, 480, 0, 0)
        ' This block always runs, under rule 69216 set just above. Every case 480 result therefore
        ' contains the color lookup text and "VVTR" after the prefix.
        If True Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The query text is produced from the base color answer by CSRuleVariableValue. It is
            ' then passed to the lookup with table key "450", the same number given to
            ' SetLookupProperties on the line above.
            strQuery = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.NullText, WindowProperty.QV2_BaseColor_BaseColorAnswer, RuleSections.eFeatures, "Base Color", "Base Color"))
            ' DirectCast requires this instance to be a VSAPKLibrary at run time, and throws
            ' InvalidCastException if it is not.
            strTemp = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(strQuery, String.Empty, String.Empty, "450")
            ' The lookup result is appended as returned. If it is empty, the value goes straight
            ' from the prefix to "VVTR".
            returnValue = returnValue & strTemp
            ' The history entry logs the running value after concatenation, for example the prefix
            ' plus the color code, not just the looked-up fragment.
            AddHistoryLogEntryLookupTableRule(69216, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "Slider PVC Base Color Code")
            strTemp = "VVTR"
            returnValue = returnValue & strTemp
            ' After this entry the value has the form prefix + color code + "VVTR", and the later
            ' blocks only add to its end.
            AddHistoryLogEntryStandardValueRule(69217, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "VVTR")
        End If

        '------------------------------------------------------------------------------------------------------------
        'Case 480 - Right Operating Panel (Exterior View)  
        'QV4_UnitType_OperatingPanelExteriorViewAnswer=Right Operating Panel and Exterior View
        'AssemblyID = 128
        '          This case will handle Slider,Double Hung and Picture Plane and will apply to all part numbers and qualifiers.
        '          A more specifc case should apply to each trim type due to the parts being different.
        '------------------------------------------------------------------------------------------------------------
        oRule.SetMainProperties(89318, 0, 0, 480, 0, 0)
        ' AndAlso binds tighter than OrElse, so the test reads: (assembly 127 and Left), or
        ' (assembly 128 and Right), or any of the three other answers whatever the assembly. Each
        ' comparison calls CSRuleVariableValue again with the same variable, so up to five calls
        ' can happen before a match.
        If (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse
            AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") Then

            ' MO is appended, not assigned, so it follows the "VVTR" added by the color block.
            strTemp = "MO"
            returnValue = returnValue & strTemp
            AddHistoryLogEntryStandardValueRule(89318, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "MO")
        End If
        '------------------------------------------------------------------------------------------------------------
        'Case 480 - Right Operating Panel (Exterior View)  
        'AssemblyID = 128
        '          This case will handle Slider,Double Hung and Picture Plane and will apply to all part numbers and qualifiers.
        '          A more specifc case should apply to each trim type due to the parts being different.
        '------------------------------------------------------------------------------------------------------------
        oRule.SetMainProperties(89320, 0, 0, 480, 0, 0)
        ' The assembly and side pairs mirror the MO test. For assemblies 127 and 128 with a plain
        ' Left or Right answer, exactly one of MO or FX is added: 127 with Right gives FX, while
        ' 127 with Left gives MO. Product type 26 adds FX whatever the answer, so "Left & Right
        ' Operating Panels" with type 26 ends in "MOFX".
        If (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse
            AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.NullText, WindowProperty.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eProductSelections, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" OrElse
            (WindowProperty.iPType = 26)) Then
            ' FX is checked after MO, so when both apply the result ends in "MOFX" and never
            ' "FXMO".
            strTemp = "FX"
            returnValue = returnValue & strTemp
            AddHistoryLogEntryStandardValueRule(89320, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "FX")
        End If
        ' The result always holds the prefix, the color code and "VVTR"; MO and FX are optional
        ' endings.
        Return returnValue
    End Function
    ''' <summary>
    ''' Returns one of two fixed part numbers for case 481: series 18 goes to rule R83685 and every
    ''' other series goes to rule R83683. The two tests are complements, so exactly one helper runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case481(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case481"
        Dim thisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim win As WeltaRia.AWindow
        Dim iParent As WeltaRia.MIREVELWrapping
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim returnValue As String = String.Empty
        'general used variables: thisGrilleApp, oRule, win, iParent
        'pt numbers and decription variables : result and history records - variable Value and Result
        win = SourceWindow
        wrapping = win.ParentWrapping()
        thisGrilleApp = win.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = win
        oRule.Wrapping = wrapping
        oRule.GrilleApp = thisGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        ' Only the series ID from this window info is tested here, and the object is passed on to
        ' the chosen helper.
        Dim WindowProperty As New WindowInfo_WNPC481(win)

        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        '--------------------------------  This BOM WINDOW PART Case is for PRODUCT LINES  -----------------------
        '--------------------------------------             SERIES 4000                   ------------------------- 
        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        'Case 481 - All Cassette Tracks
        '---------------------------------------------------------------------------------------------------------
        If WindowProperty.iSeriesID <> 18 Then
            ' returnValue is still empty here. The helper replaces it entirely rather than
            ' appending to it.
            returnValue = GetWindowPartIDValue_Case481_R83683(AssemblyID, PartID, returnValue, oRule, WindowProperty)
        End If
        '---------------------------------------------------------------------------------------------------------
        If WindowProperty.iSeriesID = 18 Then
            returnValue = GetWindowPartIDValue_Case481_R83685(AssemblyID, PartID, returnValue, oRule, WindowProperty)
        End If
        Return returnValue
    End Function
    ''' <summary>
    ''' Overwrites rc with a fixed part number and logs it under rule 88996. Whatever value came in
    ''' is discarded.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case481_R83683(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC481) As String
        Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case481_R83683"
        Dim TempValue As String = String.Empty
        If True Then
            TempValue = "AHF8417270GR"
            rc = TempValue
            ' The history entry records the new rc, which is the same as the fragment text passed
            ' as the last argument.
            AddHistoryLogEntryStandardValueRule(88996, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "AHF8417270GR")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Overwrites rc with a different fixed part number for series 18 and logs it under rule 88222.
    ''' The incoming value is discarded here too.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case481_R83685(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC481) As String
        Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case481_R83685"
        Dim TempValue As String = String.Empty
        If True Then
            TempValue = "APB8417270GR"
            rc = TempValue
            AddHistoryLogEntryStandardValueRule(88222, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "APB8417270GR")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Chooses the case 470 part number from two complementary series tests. Series 2, 19, 23 and
    ''' 24 get AHF8419270GR and every other series gets AHF8417270GR, so exactly one value is
    ''' assigned and one history entry is written.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case470(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case470"
        Dim thisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim win As WeltaRia.AWindow
        Dim iParent As WeltaRia.MIREVELWrapping
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim returnValue As String = String.Empty
        'general used variables: thisGrilleApp, oRule, win, iParent
        'pt numbers and decription variables : result and history records - variable Value and Result
        win = SourceWindow
        wrapping = win.ParentWrapping()
        thisGrilleApp = win.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = win
        oRule.Wrapping = wrapping
        oRule.GrilleApp = thisGrilleApp

        Dim strTemp As String = String.Empty
        Dim WindowProperty As New WindowInfo_WNPC470(win)

        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        '--------------------------------  This BOM WINDOW PART Case is for PRODUCT LINES  -----------------------
        '--------------------------------------             SERIES 4000         ------------------------- 
        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        'Case 470 - Hardening Bushing Base PVC 
        ' Slider		 = 2
        ' Picture Plane  = 19
        ' Door Glide   = 24,  ' Double Hung    = 23
        '------------------------------------------------------------------------------------------------------------
        If (WindowProperty.iSeriesID <> 2 _
            And WindowProperty.iSeriesID <> 19 _
            And WindowProperty.iSeriesID <> 24 _
            And WindowProperty.iSeriesID <> 23) Then
            ' The value is assigned, not appended, so the second block below would replace it if
            ' both tests could hold. They cannot, because the tests are complements.
            strTemp = "AHF8417270GR"
            returnValue = strTemp
            AddHistoryLogEntryStandardValueRule(88230, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "AHF8417270GR")
        End If
        '------------------------------------------------------------------------------------------------------------
        'Bushing Base
        ' Slider		 = 2
        ' Picture Plane  = 19
        ' Door Glide   = 24,  ' Double Hung    = 23
        '------------------------------------------------------------------------------------------------------------
        If (WindowProperty.iSeriesID = 2 _
            Or WindowProperty.iSeriesID = 19 _
            Or WindowProperty.iSeriesID = 24 _
            Or WindowProperty.iSeriesID = 23) Then
            ' The same value appears in case 471, but here it is logged under rule 88231, so the
            ' history shows which case produced it.
            strTemp = "AHF8419270GR"
            returnValue = strTemp
            AddHistoryLogEntryStandardValueRule(88231, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "AHF8419270GR")
        End If

        Return returnValue
    End Function
    ''' <summary>
    ''' Chooses the case 471 part number with the same series split and the same two strings as case
    ''' 470. Only the history rule numbers differ: 88227 and 88229 here, against 88230 and 88231 in
    ''' case 470.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case471(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case471"
        Dim thisGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim win As WeltaRia.AWindow
        Dim iParent As WeltaRia.MIREVELWrapping
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim returnValue As String = String.Empty
        'general used variables: thisGrilleApp, oRule, win, iParent
        'pt numbers and decription variables : result and history records - variable Value and Result
        win = SourceWindow
        wrapping = win.ParentWrapping()
        thisGrilleApp = win.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = win
        oRule.Wrapping = wrapping
        oRule.GrilleApp = thisGrilleApp


        Dim strTemp As String = String.Empty
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim WindowProperty As New WindowInfo_WNPC471(win)

        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        '--------------------------------  This BOM WINDOW PART Case is for PRODUCT LINES  -----------------------
        '--------------------------------------             SERIES 4000         ------------------------- 
        '---------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------
        'Case 471 - Trim Bushings Base PVC
        'Slider= 2, Picture Plane = 19, Door Glide = 24, Double Hung = 23
        '------------------------------------------------------------------------------------------------------------
        If (WindowProperty.iSeriesID <> 2 _
            And WindowProperty.iSeriesID <> 19 _
            And WindowProperty.iSeriesID <> 23 _
            And WindowProperty.iSeriesID <> 24) Then
            ' This runs for any series outside 2, 19, 23 and 24, for example series 18 or 21.
            strTemp = "AHF8417270GR"
            returnValue = strTemp
            AddHistoryLogEntryStandardValueRule(88227, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "AHF8417270GR")
        End If
        '------------------------------------------------------------------------------------------------------------
        'Bushing Trim 
        'Slider  = 2, Picture Plane  = 19, ' Double Hung    = 23 , ' Door Glide   = 24, 
        '------------------------------------------------------------------------------------------------------------
        If (WindowProperty.iSeriesID = 19 _
            Or WindowProperty.iSeriesID = 2 _
            Or WindowProperty.iSeriesID = 24 _
            Or WindowProperty.iSeriesID = 23) Then
            ' The order of the series tests differs from case 470, but the set is the same, so the
            ' outcome for each series is identical.
            strTemp = "AHF8419270GR"
            returnValue = strTemp
            AddHistoryLogEntryStandardValueRule(88229, returnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "AHF8419270GR")
        End If

        Return returnValue
    End Function
	''' <summary>
	''' Builds the case 473 main-frame part number. Series 2, 19, 6, 23 and 24 go to rule R68939,
	''' and series 5, 4, 22 and 21 go to rule R69002. The two sets do not overlap, so at most one
	''' rule runs. Any other series, such as 18, returns an empty string.
	''' </summary>
	Private Function GetWindowPartIDValue_Case473(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case473"
		Dim thisGrilleApp As WeltaRia.AGrilleApp = Nothing
		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim win As WeltaRia.AWindow
		Dim iParent As WeltaRia.MIREVELWrapping
		Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim returnValue As String = String.Empty
		'general used variables: thisGrilleApp, oRule, win, iParent
		'pt numbers and decription variables : result and history records - variable Value and Result
		win = SourceWindow
		wrapping = win.ParentWrapping()
		thisGrilleApp = win.Grilleapp
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = win
		oRule.Wrapping = wrapping
		oRule.GrilleApp = thisGrilleApp
		Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
		Dim WindowProperty As New WindowInfo_WNPC473(win)
		' The lookup attributes come from the source window and assembly ID. They are passed down
		' to the helpers, which use them to build the parameters for each custom-condition check.
		oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID) '5-29-08

		'---------------------------------------------------------------------------------------------------------
		'---------------------------------------------------------------------------------------------------------
		'--------------------------------  This BOM WINDOW PART Case is for PRODUCT LINES  -----------------------
		'--------------------------------------             SERIES 4000         ------------------------- 
		'---------------------------------------------------------------------------------------------------------
		'---------------------------------------------------------------------------------------------------------
		'Case 473 - Complete Main Frame 
		'----------------------------------------------------------------
		If (WindowProperty.iSeriesID = 2 Or WindowProperty.iSeriesID = 19 Or WindowProperty.iSeriesID = 6 Or WindowProperty.iSeriesID = 23 Or WindowProperty.iSeriesID = 24) Then
			' Inside R68939 only series 23 and 24 from this set reach the R89906 prefix, while
			' series 2, 19 and 6 reach R89905.
			returnValue = GetWindowPartIDValue_Case473_R68939(AssemblyID, PartID, returnValue, oRule, WindowProperty, oAttributes)
		End If
		'---------------------------------------------------------------------------------------------------------'
		'Case 473 - Complete Main Frame 
		'----------------------------------------------------------------
		If (WindowProperty.iSeriesID = 5 Or WindowProperty.iSeriesID = 4 Or WindowProperty.iSeriesID = 22 Or WindowProperty.iSeriesID = 21) Then
			returnValue = GetWindowPartIDValue_Case473_R69002(AssemblyID, PartID, returnValue, oRule, WindowProperty, oAttributes)
		End If
		Return returnValue
	End Function
	''' <summary>
	''' Assembles the main-frame part number in this order: first BV__, then a prefix fragment from
	''' R89905 or R89906, then HBU, and finally the suffix from R80489. The suffix is added only
	''' when neither custom condition holds. For example, series 2 with both conditions false gives
	''' "BV__PUHBU" followed by the R80489 pieces.
	''' </summary>
	Private Function GetWindowPartIDValue_Case473_R68939(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC473, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case473_R68939"
		Dim TempValue As String = String.Empty
		Dim bUse As Boolean
		If True Then
			TempValue = "BV__"
			' rc is overwritten, so BV__ always opens this part number, whatever the caller passed
			' in.
			rc = TempValue
			AddHistoryLogEntryStandardValueRule(68929, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eQualifierRule, BomHistoryTargets.ePart, "BV__")
		End If
		' The two prefix tests are complements on the series ID, so exactly one prefix helper
		' runs.
		If (winProps.iSeriesID <> 21 And winProps.iSeriesID <> 22 And winProps.iSeriesID <> 23 And winProps.iSeriesID <> 24) Then
			'Prefix
			rc = GetWindowPartIDValue_Case473_R89905(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If (winProps.iSeriesID = 21 Or winProps.iSeriesID = 22 Or winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
			'Prefix
			rc = GetWindowPartIDValue_Case473_R89906(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If True Then
			' HBU always follows the prefix fragment, whichever prefix helper ran.
			TempValue = "HBU"
			rc = rc & TempValue
			AddHistoryLogEntryStandardValueRule(68938, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "HBU")
		End If
		' A CFNotSet flag marks a condition that has not yet been evaluated. Once CustomCondition
		' has been called, the result and the cleared flag are stored on winProps, and later
		' checks in this rule and the other helpers read the stored result.
		If winProps.CFNotSet_AcI819Cms Then
			winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI819Cms = False
		End If
		bUse = Not winProps.CF_AcI819Cms
		If bUse Then
			' AcI821Cfx is evaluated only when AcI819Cms is false. If the first condition already
			' rules the suffix out, the second is never computed here.
			If winProps.CFNotSet_AcI821Cfx Then
				winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI821Cfx = False
			End If
			bUse = Not winProps.CF_AcI821Cfx
		End If
		' R80489 runs only when both custom conditions are false, so its pieces come after HBU and
		' never appear when either condition holds.
		If bUse Then
			rc = GetWindowPartIDValue_Case473_R80489(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function
	''' <summary>
	''' Appends exactly one fragment: PU when both custom conditions are false, and RF when either
	''' one is true. With AcI819Cms true and AcI821Cfx false, for example, the first test fails and
	''' the second sets bUse from the negated AcI821Cfx, so RF is appended.
	''' </summary>
	Private Function GetWindowPartIDValue_Case473_R89905(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC473, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case473_R89905"
		Dim TempValue As String = String.Empty

		' AcI819Cms is evaluated first, and AcI821Cfx only when it is needed. This matches the
		' order used in R68939, so the cached results agree whichever helper evaluates them first.
		If winProps.CFNotSet_AcI819Cms Then
			winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI819Cms = False
		End If
		Dim bUse As Boolean = Not winProps.CF_AcI819Cms
		If bUse Then
			If winProps.CFNotSet_AcI821Cfx Then
				winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI821Cfx = False
			End If
			bUse = Not winProps.CF_AcI821Cfx
		End If
		' PU is appended only when both conditions are false, checked through the same two-step
		' test that guards the R80489 call in R68939.
		If bUse Then
			TempValue = "PU"
			rc = rc & TempValue
			AddHistoryLogEntryStandardValueRule(89902, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "PU")
		End If
		' This makes sure AcI821Cfx has been evaluated before it is read, because the PU test
		' above may have skipped it when AcI819Cms was true.
		If winProps.CFNotSet_AcI821Cfx Then
			winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI821Cfx = False
		End If
		' If AcI821Cfx is true, bUse stays true and RF is appended. If it is false, RF depends on
		' AcI819Cms being true, and the inner recheck of AcI821Cfx then gives true.
		bUse = winProps.CF_AcI821Cfx
		If Not bUse Then
			If winProps.CFNotSet_AcI819Cms Then
				winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI819Cms = False
			End If
			bUse = winProps.CF_AcI819Cms
			If bUse Then
				If winProps.CFNotSet_AcI821Cfx Then
					winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI821Cfx = False
				End If
				bUse = Not winProps.CF_AcI821Cfx
			End If
		End If
		If bUse Then
			' RF and PU cannot both be appended, because the PU test needs both conditions false
			' and the RF test needs at least one of them true.
			TempValue = "RF"
			rc = rc & TempValue
			AddHistoryLogEntryStandardValueRule(89901, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "RF")
		End If
		Return rc
	End Function
	''' <summary>
	''' Appends RF without any condition for series 21 to 24. It is logged under rule 89904, which
	''' keeps it apart from the RF logged as rule 89901 by R89905.
	''' </summary>
	Private Function GetWindowPartIDValue_Case473_R89906(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC473, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case473_R89906"
		Dim TempValue As String = String.Empty
		Dim bUse As Boolean
		If True Then
			TempValue = "RF"
			rc = rc & TempValue
			AddHistoryLogEntryStandardValueRule(89904, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "RF")
		End If
		Return rc
	End Function
	''' <summary>
	''' Appends the frame suffix. It adds the output of R86306 and/or R86307 according to base
	''' product type and assembly, then MO unless the lock type answer is one of four
	''' mortise-related values.
	''' </summary>
	Private Function GetWindowPartIDValue_Case473_R80489(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC473, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Const ModuleName As String = "BOM_WindowPart_WNPC.GetWindowPartIDValue_Case473_R80489"
		Dim TempValue As String = String.Empty
		Dim bUse As Boolean
		' The test reduces to "base type is not 26, or assembly is not 173". R86306 is skipped
		' only for base type 26 together with assembly 173. For example, base type 5 with assembly
		' 173 runs R86306 and then R86307, in that order.
		If (winProps.iBasePType <> 26 Or (winProps.iBasePType = 26 And AssemblyID <> 173)) Then
			rc = GetWindowPartIDValue_Case473_R86306(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		' Every assembly 173 runs R86307. Combined with the test above, base type 26 with assembly
		' 173 gets only the R86307 fragment.
		If (AssemblyID = 173) Then
			rc = GetWindowPartIDValue_Case473_R86307(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		' The rule is given number 80491 before the lock-type comparisons, and the MO history
		' entry below uses the same number.
		oRule.SetMainProperties(80491, 0, 0, 473, 0, 0)
		' MO is appended only when the lock type answer matches none of the four listed strings.
		' An empty answer therefore gets MO too. Each comparison calls CSRuleVariableValue again
		' with the same variable.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.NullText, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.eProductSelections, "Hardware", "Lock Type")) <> "Mortise Two Point" AndAlso
				CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.NullText, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.eProductSelections, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso
				CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.NullText, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.eProductSelections, "Hardware", "Lock Type")) <> "Prep for Mortise Handle" AndAlso
				CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.NullText, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.eProductSelections, "Hardware", "Lock Type")) <> "Prep for Mortise Handle 2 Pt") Then
			TempValue = "MO"
			rc = rc & TempValue
			AddHistoryLogEntryStandardValueRule(80491, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookupTableRule, BomHistoryTargets.ePart, "MO")
		End If

		' The returned rc holds everything appended by the R86306 and R86307 helpers, plus MO when
		' it applies, after the BV__, prefix and HBU text supplied by the caller.
		Return rc
	End Function
End Class
