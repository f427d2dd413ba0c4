' Computes bill-of-materials part-ID strings for a window, with one private function per numbered
' rule plus two helpers for rule 187. Each function first fills a BOMRule with the window, the
' window's parent wrapping and its grille app. It then builds retValue by assigning a base segment
' and appending further segments whenever conditions on answer attributes hold. Segments come from
' literal constants, from lookup tables read through DataAccess.LookupAttribute, or from named
' routines run through CustomBOMValue. Each assignment or append is followed by a history log
' entry. The functions share no state except the objects passed into them.
Imports WeltaRia.Interface.Runtime.Reports.BillOfMaterials.BillOfMaterials
Imports WeltaRia.PK40.Reports
Imports ZALDETIA.DataPlus.Utility

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "Window Part IDs"


#Region " Rule 158 - Hardware Door Knocker --- Template Part ID:50880, Old Standard/LUT Part ID:50880, New Standard/LUT Part ID:50880 "
	
	''' <summary>
	''' Builds the rule 158 value from a constant prefix followed by a table lookup on the door
	''' knocker answer. There is no condition, so both steps run on every call.
	''' </summary>
	Private Function GetWindowPartIDValue_Case158(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
'158 Hardware Door Knocker = Standard Value
'? +: Attribute 344
'158 Hardware Door Knocker = Use Lookup Table
'? +: Table 391, Locked
'
        Dim retValue As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grillApp As WeltaRia.AGrilleApp = Nothing
        ' Member access on SourceWindow happens here, so passing Nothing raises a
        ' NullReferenceException before any value is built.
        vswrap = win.ParentWrapping
        grillApp = win.Grilleapp
		' oRule is the context object handed to CSRuleVariableValue below. Window, wrapping and
		' grille app are set before any rule property so that every later evaluation sees the same
		' window.
		Dim oRule As BOMRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = vswrap
        oRule.GrilleApp = grillApp
		
        Dim ruleName As String = String.Empty
        Dim tempString As String = ""
        Dim bRuleSatisfied As Boolean
        Dim winProps As New WindowInfo_WNPC158(win)
        ' Set to True with no test, so the prefix branch always runs and retValue starts as
        ' "Knocker-".
        bRuleSatisfied = True
        If bRuleSatisfied Then
            ruleName = "Knocker-"
            retValue = ruleName
            ' The log action is Calculated because this step replaces retValue. Later steps that
            ' extend the string log AddedTo instead.
            AddHistoryLogEntryStandardValueRule(50874, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calculated, BomHistoryTargets.Part, "Knocker-")
    		oRule.SetMainProperties(50880,,,158)
    		' Records attribute 344 and table 391 on oRule before the answer is read, matching the
    		' attribute and table named in the template comments.
    		oRule.SetLookupProperties(344, 391, "Hardware Door Knocker")
    		tempString = CSRuleVariableValue(oRule,New RuleVariable("QV2_Hardware_DoorKnockerAnswer", RuleVariableTypes.Attribute, winProps.QV2_Hardware_DoorKnockerAnswer, RuleSections.unspecified,"Hardware","Door Knocker"))
    		' The table number is passed as the text "391". Whatever the lookup returns is
    		' appended, so a result of "X" gives "Knocker-X". If the lookup returns an empty
    		' string or Nothing, VB string concatenation leaves "Knocker-" unchanged.
    		ruleName = DataAccess.LookupAttribute(tempString, String.Empty, String.Empty, "391")
    		retValue &= ruleName
    		AddHistoryLogEntryLookupTableRule(50880, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "Hardware Door Knocker")
        End If		
		Return retValue
	End Function
#End Region

#Region " Rule 182 - Barspacing --- Template Part ID:71664, Old Standard/LUT Part ID:71664, New Standard/LUT Part ID:71664 "
	
	''' <summary>
	''' Rule 182 takes its whole value from the custom routine GETCURRENTAINST911, with no condition
	''' and no constant segments.
	''' </summary>
	Private Function GetWindowPartIDValue_Case182(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
'182 Barspacing = Custom Function
'182 Barspacing = Enter custom function Name / Parameters / Conditional Values
'	Conditional GETCURRENTAINST911
'
        Dim retValue As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grillApp As WeltaRia.AGrilleApp = Nothing
        vswrap = win.ParentWrapping
        grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = vswrap
        oRule.GrilleApp = grillApp
        Dim oCustParam As BOMLookupRoutineAttributes
        Dim tempString As String = String.Empty
        ' oCustParam bundles the source window and assembly ID. It is wrapped in a
        ' CustomBOMValueParam so the named routine receives that context.
        oCustParam = New BOMLookupRoutineAttributes(SourceWindow,AssemblyID)
        Dim bRuleSatisfied As Boolean = True
        If bRuleSatisfied Then
            tempString = CustomBOMValue("GETCURRENTAINST911",New CustomBOMValueParam(oCustParam))
            ' The routine's result replaces retValue outright, so an empty result is returned as
            ' empty.
            retValue = tempString
            AddHistoryLogEntryCustomFunctionRule(71664, retValue, AssemblyID, -1, PartID,-1, BomHistoryActions.Calculated, BomHistoryTargets.Part,"GETCURRENTAINST911")
        End If		
		Return retValue
	End Function
#End Region

#Region " Rule 184 - Interior Scotia --- Template Part ID:71662, Old Standard/LUT Part ID:71662, New Standard/LUT Part ID:71662 "
	
	''' <summary>
	''' Rule 184 follows the same pattern as rule 182 but calls GETCURRENTAINST910. Rule 129 below
	''' calls the same routine with the same kind of parameter.
	''' </summary>
	Private Function GetWindowPartIDValue_Case184(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
'184 Interior Scotia = Custom Function
'184 Interior Scotia = Enter custom function Name / Parameters / Conditional Values
'	Conditional GETCURRENTAINST910
'
        Dim retValue As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grillApp As WeltaRia.AGrilleApp = Nothing
        vswrap = win.ParentWrapping
        grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = vswrap
        oRule.GrilleApp = grillApp
        Dim oCustParam As BOMLookupRoutineAttributes
        Dim tempString As String = String.Empty
        oCustParam = New BOMLookupRoutineAttributes(SourceWindow,AssemblyID)
        Dim bRuleSatisfied As Boolean = True
        If bRuleSatisfied Then
            tempString = CustomBOMValue("GETCURRENTAINST910",New CustomBOMValueParam(oCustParam))
            retValue = tempString
            AddHistoryLogEntryCustomFunctionRule(71662, retValue, AssemblyID, -1, PartID,-1, BomHistoryActions.Calculated, BomHistoryTargets.Part,"GETCURRENTAINST910")
        End If		
		Return retValue
	End Function
#End Region

#Region " Rule 187 - Hinge Pin Code --- Template Part ID:81337, Old Standard/LUT Part ID:81337, New Standard/LUT Part ID:81337 "
	
	''' <summary>
	''' Builds the rule 187 value in three parts. It starts with "H-", lets one of two helpers
	''' append a glass-moulding code chosen by product type, and then appends "SC". The string is
	''' threaded through the helper, which returns the extended value.
	''' </summary>
	Private Function GetWindowPartIDValue_Case187(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
'187 Hinge Pin Code = Standard Value
'? +: Case ProductCode
'	Constant H-
'	AnyOtherCase
'187 Hinge Pin Code = Standard Value
'? +: Case ProductType
'	Constant 39
'187 Hinge Pin Code = Standard Value
'? +: Rule Variable
'? +: Case QV2_DoorPanel_GlassMouldingAnswer
'	Constant Flat Resin Glass Moulding
'	ConstantValueTemplate FLGM
'	Constant Stainable Woodgrain Glass Moulding
'	ConstantValueTemplate WGGM
'	AnyOtherCase
'187 Hinge Pin Code = Standard Value
'? +: Add to constant value template "FL Scotia Cap Code" ( Not Spaced )
'? =: Constant SC
'
        Dim retValue As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grillApp As WeltaRia.AGrilleApp = Nothing
        vswrap = win.ParentWrapping
        grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = vswrap
        oRule.GrilleApp = grillApp
		
        Dim ruleName As String = String.Empty
        Dim bRuleSatisfied As Boolean
        Dim winProps As New WindowInfo_WNPC187(win)
        bRuleSatisfied = True
        If bRuleSatisfied Then
            ' Sets the base segment. Everything later appends to this "H-".
            ruleName = "H-"
            retValue = ruleName
            AddHistoryLogEntryStandardValueRule(81340, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calculated, BomHistoryTargets.Part, "H-")
        End If		
        ' The two product-type tests are complements of each other. For a given iPType, only one
        ' helper runs: the door-panel helper for any type other than 39, and the sidelite helper
        ' for type 39.
        bRuleSatisfied = (winProps.iPType <> 39)
        If bRuleSatisfied Then
            ' The helper receives retValue by value as rc and returns the extended string. The
            ' result must be assigned back here, or the appended moulding code would be lost.
            retValue = GetWindowPartIDValue_Case187_R81337(AssemblyID, PartID, retValue, oRule, winProps)
        End If		
        bRuleSatisfied = (winProps.iPType = 39)
        If bRuleSatisfied Then
            retValue = GetWindowPartIDValue_Case187_R81343(AssemblyID, PartID, retValue, oRule, winProps)
        End If		
        ' "SC" is appended unconditionally and last. For example, type 12 with "Flat Resin Glass
        ' Moulding" gives "H-FLGMSC", while any unmatched moulding gives "H-SC".
        bRuleSatisfied = True
        If bRuleSatisfied Then
            ruleName = "SC"
            ' retvalue and retValue are the same variable because VB identifiers are
            ' case-insensitive.
            retvalue &= ruleName
			AddHistoryLogEntryStandardValueRule(71676, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "SC")
        End If		
		Return retValue
	End Function
#Region " GetWindowPartIDValue_Case187_R81337  - Part ID: 81337, Old Standard/LUT Part ID:81337, New Standard/LUT Part ID:81337 "
	
	''' <summary>
	''' Appends a moulding code from the door-panel glass moulding answer: "FLGM" for the flat resin
	''' text and "WGGM" for the stainable woodgrain text. The incoming string is returned unchanged
	''' when neither text matches.
	''' </summary>
	Private Function GetWindowPartIDValue_Case187_R81337(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC187) As String
        Dim ruleName As String = String.Empty
        ' Each check stamps its own part ID on oRule before CSRuleVariableValue is called with
        ' oRule. The same ID is then used in that check's log entry.
        oRule.SetMainProperties(81336,,,187)
        ' The answer is compared to an exact text. A value that differs from the expected text in
        ' any way satisfies neither check.
        Dim bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Attribute, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.General,"Door Panel","Glass Moulding")) = "Flat Resin Glass Moulding"
        If bRuleSatisfied Then
            ruleName = "FLGM"
            rc &= ruleName
			AddHistoryLogEntryStandardValueRule(81336, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "FLGM")
        End If		
        oRule.SetMainProperties(81339,,,187)
        ' Same answer, second candidate text. Because the two texts differ, a single answer value
        ' can satisfy at most one of the two checks.
        bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Attribute, winProps.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.General,"Door Panel","Glass Moulding")) = "Stainable Woodgrain Glass Moulding"
        If bRuleSatisfied Then
            ruleName = "WGGM"
            rc &= ruleName
			AddHistoryLogEntryStandardValueRule(81339, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "WGGM")
        End If		
		' For example, rc "H-" with the woodgrain answer returns "H-WGGM".
		Return rc
	End Function
#End Region

#Region " GetWindowPartIDValue_Case187_R81343  - Part ID: 81343, Old Standard/LUT Part ID:81343, New Standard/LUT Part ID:81343 "
	
	''' <summary>
	''' The product type 39 counterpart reads the sidelite glass moulding answer instead. It tests
	''' woodgrain before flat resin, but since at most one text matches, the order does not change
	''' the result.
	''' </summary>
	Private Function GetWindowPartIDValue_Case187_R81343(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC187) As String
        Dim ruleName As String = String.Empty
        ' Part IDs 81341 and 81342 are used here for both oRule and the logs, kept apart from the
        ' 81336 and 81339 used by the door-panel helper.
        oRule.SetMainProperties(81341,,,187)
        Dim bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Attribute, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.General,"Sidelite Panel","Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding"
        If bRuleSatisfied Then
            ruleName = "WGGM"
            rc &= ruleName
			AddHistoryLogEntryStandardValueRule(81341, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "WGGM")
        End If		
        oRule.SetMainProperties(81342,,,187)
        bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Attribute, winProps.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.General,"Sidelite Panel","Sidelite Glass Moulding")) = "Flat Resin Glass Moulding"
        If bRuleSatisfied Then
            ruleName = "FLGM"
            rc &= ruleName
			AddHistoryLogEntryStandardValueRule(81342, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "FLGM")
        End If		
		' Returns rc as received when the sidelite answer matches neither text, so the caller then
		' produces "H-SC".
		Return rc
	End Function
#End Region
#End Region

#Region " Rule 188 - Calculate Noble Code --- Template Part ID:48703, Old Standard/LUT Part ID:48703, New Standard/LUT Part ID:48703 "
	
	''' <summary>
	''' Picks between a custom-computed code and the constant "Noble_PTO", depending on the
	''' IsNobleInTrackpoint custom condition.
	''' </summary>
	Private Function GetWindowPartIDValue_Case188(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
'188 Calculate Noble Code = Custom Function
'? +: Case IsNobleInTrackpoint
'	Constant True
'188 Calculate Noble Code = Enter custom function Name / Parameters / Conditional Values
'	Conditional GetNobleCode
'
        Dim retValue As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grillApp As WeltaRia.AGrilleApp = Nothing
        vswrap = win.ParentWrapping
        grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = vswrap
        oRule.GrilleApp = grillApp
        Dim tempString As String = String.Empty
        Dim bRuleSatisfied As Boolean
        Dim winProps As New WindowInfo_WNPC188(win)
        Dim oCustParam As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow,AssemblyID)
        ' winProps caches the custom condition. CustomCondition is called only while the not-set
        ' flag is True, then the result is stored and the flag is cleared.
        If (winProps.CFNotSet_IsNobleInTrackpoint) Then
            winProps.CF_IsNobleInTrackpoint = CustomCondition("IsNobleInTrackpoint",New CustomBOMValueConditionParam(oCustParam))
            winProps.CFNotSet_IsNobleInTrackpoint = False
        End If
        ' When the condition holds, the GetNobleCode routine supplies the whole value.
        bRuleSatisfied = winProps.CF_IsNobleInTrackpoint
        If bRuleSatisfied Then
            tempString = CustomBOMValue("GetNobleCode",New CustomBOMValueParam(oCustParam))
            retValue = tempString
            AddHistoryLogEntryCustomFunctionRule(48703, retValue, AssemblyID, -1, PartID,-1, BomHistoryActions.Calculated, BomHistoryTargets.Part,"GetNobleCode")
        End If		
        ' The flag was already cleared above, so this block does not call CustomCondition again.
        ' Both branches therefore test the same cached value, and exactly one of them runs.
        If (winProps.CFNotSet_IsNobleInTrackpoint) Then
            winProps.CF_IsNobleInTrackpoint = CustomCondition("IsNobleInTrackpoint",New CustomBOMValueConditionParam(oCustParam))
            winProps.CFNotSet_IsNobleInTrackpoint = False
        End If
        ' The negated cached condition chooses the constant, so a False condition returns
        ' "Noble_PTO".
        bRuleSatisfied = Not (winProps.CF_IsNobleInTrackpoint)
        If bRuleSatisfied Then
            tempString = "Noble_PTO"
            retValue = tempString
            AddHistoryLogEntryStandardValueRule(48704, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calculated, BomHistoryTargets.Part, "Noble_PTO")
        End If		
		Return retValue
	End Function
#End Region

#Region " Rule 111 - AP: Pivot Screen Astragal Blocking --- Template Part ID:51499, Old Standard/LUT Part ID:51499, New Standard/LUT Part ID:51499 "
	
	''' <summary>
	''' Builds "ASTRAGALBLK-" plus a one-letter suffix chosen by the aluminium post shape answer.
	''' </summary>
	Private Function GetWindowPartIDValue_Case111(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
'111 AP: Pivot Screen Astragal Blocking = Standard Value
'? +: Rule Variable
'? +: Case QV2_UnitType_AluminiumPostShapeAnswer
'	Constant Contour
'	ConstantValueTemplate C
'111 AP: Pivot Screen Astragal Blocking = Standard Value
'? +: Rule Variable
'? +: Case QV2_UnitType_AluminiumPostShapeAnswer
'	Constant Contemporain
'	ConstantValueTemplate F
'111 AP: Pivot Screen Astragal Blocking = Standard Value
'? +: Add to constant value template "AP: Pivot Screen Astragal Spacing Fixed" ( Not Spaced )
'? +: Constant ASTRAGALBLK-
'
        Dim retValue As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grillApp As WeltaRia.AGrilleApp = Nothing
        vswrap = win.ParentWrapping
        grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = vswrap
        oRule.GrilleApp = grillApp
		
        Dim ruleName As String = String.Empty
        Dim bRuleSatisfied As Boolean
        Dim winProps As New WindowInfo_WNPC111(win)
        bRuleSatisfied = True
        If bRuleSatisfied Then
            ' The base segment is set unconditionally and logged as Calculated.
            ruleName = "ASTRAGALBLK-"
            retValue = ruleName
            AddHistoryLogEntryStandardValueRule(51499, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calculated, BomHistoryTargets.Part, "ASTRAGALBLK-")
        End If		
        ' The part ID for the "Contour" check is placed on oRule before that answer is evaluated.
        oRule.SetMainProperties(57837,,,111)
        ' "Contour" appends "C", giving "ASTRAGALBLK-C".
        bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV2_UnitType_AluminiumPostShapeAnswer", RuleVariableTypes.Attribute, winProps.QV2_UnitType_AluminiumPostShapeAnswer, RuleSections.General,"Unit Type","Aluminium Post Shape")) = "Contour"
        If bRuleSatisfied Then
            ruleName = "C"
            retvalue &= ruleName
			AddHistoryLogEntryStandardValueRule(57837, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "C")
        End If		
        oRule.SetMainProperties(57838,,,111)
        ' "Contemporain" appends "F". Any other answer leaves the value as "ASTRAGALBLK-".
        bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV2_UnitType_AluminiumPostShapeAnswer", RuleVariableTypes.Attribute, winProps.QV2_UnitType_AluminiumPostShapeAnswer, RuleSections.General,"Unit Type","Aluminium Post Shape")) = "Contemporain"
        If bRuleSatisfied Then
            ruleName = "F"
            retvalue &= ruleName
			AddHistoryLogEntryStandardValueRule(57838, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "F")
        End If		
 		' At most one suffix is appended, because both checks compare the same answer to different
 		' texts.
 		Return retValue
	End Function
#End Region

#Region " Rule 128 - H Flatstock --- Template Part ID:49857, Old Standard/LUT Part ID:49857, New Standard/LUT Part ID:49857 "
	
	''' <summary>
	''' Starts from "H-24FLTSTK" and appends colour codes. Up to three table lookups depend on paint
	''' answers, and two constants depend on frame colour together with a "No" paint answer.
	''' </summary>
	Private Function GetWindowPartIDValue_Case128(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
				'128 H Flatstock = Standard Value +: Attribute 696
				'128 H Flatstock = Standard Value +: Rule Variable --------------------? +: Case QV2_ColorFinish_PaintAnswer -------------------------? +: Constant Yes (Exterior and Interior Same) -------------------------? +: Lookup up using table #581 -------------------------? +: Add attribute 442 -------------------------? +: Rule Variable --------------------? +: Case QV3_ColorFinish_PaintColorAnswer -------------------------? +: Constant * -------------------------? =: Do A Table Lookup, Read-only --------------------=: Use Table 581, NOT Spaced
				'128 H Flatstock = Standard Value +: Rule Variable --------------------? +: Case QV4_ColorFinish_ExteriorPaintColorAnswer -------------------------? +: Constant Exterior painted all same color -------------------------? +: Lookup up using table #582 -------------------------? +: Add attribute 443 -------------------------? +: Rule Variable --------------------? +: Case QV5_ColorFinish_ExteriorColorAnswer -------------------------? +: Constant * -------------------------? =: Do A Table Lookup, Read-only --------------------=: Use Table 582, NOT Spaced
				'128 H Flatstock = Standard Value +: Rule Variable --------------------? +: Case QV4_ColorFinish_ExteriorPaintColorAnswer -------------------------? +: Constant Exterior painted different colors -------------------------? +: Lookup up using table #583 -------------------------? +: Add attribute 444 -------------------------? +: Rule Variable --------------------? +: Case QV6_ColorFinish_ExteriorFramePaintColorsAnswer -------------------------? +: Constant * -------------------------? =: Do A Table Lookup, Read-only --------------------=: Use Table 583, NOT Spaced
				'128 H Flatstock = Standard Value +: Rule Variable --------------------? +: Case QV7_ColorFinish_FrameOptionsColorAnswer -------------------------? +: Constant White (#141) -------------------------? +: AND --------------------? +: Rule Variable --------------------? +: Case QV2_ColorFinish_PaintAnswer -------------------------? +: Constant No -------------------------------? =: Add to constant value template "Flatstock PVC color #1" ( Not Spaced ) -------------------------------? +: Constant PVCW141
				'128 H Flatstock = Standard Value +: Rule Variable --------------------? +: Case QV7_ColorFinish_FrameOptionsColorAnswer -------------------------? +: Constant Cream White (#137) -------------------------? +: AND --------------------? +: Rule Variable --------------------? +: Case QV2_ColorFinish_PaintAnswer -------------------------? +: Constant No -------------------------------? =: Add to constant value template "Flatstock color code 1" ( Not Spaced ) -------------------------------? +: Constant W136
				'
				Dim retValue As String = String.Empty
				Dim win As WeltaRia.AWindow = SourceWindow
				Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
				Dim grillApp As WeltaRia.AGrilleApp = Nothing
				
				vswrap = win.ParentWrapping
				grillApp = win.Grilleapp
				Dim oRule As BOMRule = New BOMRule
				oRule.Window = win
				oRule.Wrapping = vswrap
				oRule.GrilleApp = grillApp
				
				Dim ruleName As String = String.Empty
				Dim tempString As String = ""
				Dim bRuleSatisfied As Boolean
				' Holds the answer attributes that the checks below pass into RuleVariable
				' objects.
				Dim winProps As New WindowInfo_WNPC128(win)
				bRuleSatisfied = True
				If bRuleSatisfied Then
					' Base segment. Every later segment is appended with no separator, matching
					' the "NOT Spaced" notes in the template comments.
					ruleName = "H-24FLTSTK"

					retValue = ruleName
					AddHistoryLogEntryStandardValueRule(49857, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calculated, BomHistoryTargets.Part, "H-24FLTSTK")
				End If		

				oRule.SetMainProperties(84784,,,128)
				' Paint answer "Yes (Exterior and Interior Same)" triggers a lookup of the paint
				' colour answer in table 581, recorded under attribute 442.
				bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Attribute, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.General,"Color / Finish","Paint")) = "Yes (Exterior and Interior Same)"
				If bRuleSatisfied  Then
					oRule.SetLookupProperties(442, 581, "Paint Color (Aluminum Flat Stock)")
					tempString = CSRuleVariableValue(oRule,New RuleVariable("QV3_ColorFinish_PaintColorAnswer", RuleVariableTypes.Attribute, winProps.QV3_ColorFinish_PaintColorAnswer, RuleSections.unspecified,"Color / Finish","Paint Color"))
					' The lookup result is appended directly. A paint colour whose lookup returns
					' "AB" gives "H-24FLTSTKAB".
					ruleName = DataAccess.LookupAttribute(tempString, String.Empty, String.Empty, "581")

					retValue &= ruleName
					AddHistoryLogEntryLookupTableRule(84784, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "Paint Color (Aluminum Flat Stock)")
				End If

				oRule.SetMainProperties(84785,,,128)
				' This check is independent of the interior paint check above. Both can fire, and
				' their lookup results are then appended in the order they are tested.
				bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Attribute, winProps.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.General,"Color / Finish","Exterior Paint Color")) = "Exterior painted all same color"
				If bRuleSatisfied  Then
					oRule.SetLookupProperties(443, 582, "Paint Exterior Color (Aluminum Flat Stock)")
					tempString = CSRuleVariableValue(oRule,New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Attribute, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.unspecified,"Color / Finish","Exterior Color"))
					ruleName = DataAccess.LookupAttribute(tempString, String.Empty, String.Empty, "582")

					retValue &= ruleName
					AddHistoryLogEntryLookupTableRule(84785, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "Paint Exterior Color (Aluminum Flat Stock)")
				End If

				oRule.SetMainProperties(84786,,,128)
				' The "Exterior painted different colors" answer uses table 583 on the frame paint
				' colours answer. It cannot fire together with the 582 branch, because both
				' compare the same exterior paint answer.
				bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV4_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Attribute, winProps.QV4_ColorFinish_ExteriorPaintColorAnswer, RuleSections.General,"Color / Finish","Exterior Paint Color")) = "Exterior painted different colors"
				If bRuleSatisfied  Then
					oRule.SetLookupProperties(444, 583, "Paint Exterior Frame Color Code (Alum. Flat Stock)")
					tempString = CSRuleVariableValue(oRule,New RuleVariable("QV6_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Attribute, winProps.QV6_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.unspecified,"Color / Finish","Exterior Frame Paint Colors"))
					ruleName = DataAccess.LookupAttribute(tempString, String.Empty, String.Empty, "583")

					retValue &= ruleName
					AddHistoryLogEntryLookupTableRule(84786, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "Paint Exterior Frame Color Code (Alum. Flat Stock)")
				End If

				oRule.SetMainProperties(62399,,,128)
				' AndAlso short-circuits, so the paint answer is evaluated only when the frame
				' colour is "White (#141)". Both conditions must hold to append "PVCW141".
				bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV7_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Attribute, winProps.QV7_ColorFinish_FrameOptionsColorAnswer, RuleSections.General,"Color / Finish","Frame Options Color")) = "White (#141)"
                bRuleSatisfied = (bRuleSatisfied AndAlso (CSRuleVariableValue(oRule,New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Attribute, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.General,"Color / Finish","Paint")) = "No"))
				If bRuleSatisfied Then
					ruleName = "PVCW141"

					retvalue &= ruleName
					AddHistoryLogEntryStandardValueRule(62399, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "PVCW141")
				End If		

				oRule.SetMainProperties(90029,,,128)
				' Same structure for "Cream White (#137)", which appends "W136".
				bRuleSatisfied = CSRuleVariableValue(oRule,New RuleVariable("QV7_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Attribute, winProps.QV7_ColorFinish_FrameOptionsColorAnswer, RuleSections.General,"Color / Finish","Frame Options Color")) = "Cream White (#137)"
                bRuleSatisfied = (bRuleSatisfied AndAlso (CSRuleVariableValue(oRule,New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Attribute, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.General,"Color / Finish","Paint")) = "No"))
				If bRuleSatisfied Then
					ruleName = "W136"

					retvalue &= ruleName
					AddHistoryLogEntryStandardValueRule(90029, retValue, AssemblyID, -1, PartID, -1, BomHistoryActions.AddedTo, BomHistoryTargets.Part, "W136")
				End If		


 
				' For example, paint "No" with frame colour "White (#141)" and no exterior paint
				' match returns "H-24FLTSTKPVCW141".
				Return retValue
	End Function
#End Region

#Region " Rule 129 - Jamb Kit --- Template Part ID:71661, Old Standard/LUT Part ID:71661, New Standard/LUT Part ID:71661 "
	
	''' <summary>
	''' Rule 129 takes its whole value from GETCURRENTAINST910 with no condition, just like rule
	''' 184.
	''' </summary>
	Private Function GetWindowPartIDValue_Case129(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
		'129 Jamb Kit = Custom Function
		'129 Jamb Kit = Enter custom function Name / Parameters / Conditional Values
		'	Conditional GETCURRENTAINST910
		'
		Dim retValue As String = String.Empty
		Dim win As WeltaRia.AWindow = SourceWindow
		Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
		Dim grillApp As WeltaRia.AGrilleApp = Nothing
		
		vswrap = win.ParentWrapping
		grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
		oRule.Window = win
		oRule.Wrapping = vswrap
		oRule.GrilleApp = grillApp
		Dim oCustParam As BOMLookupRoutineAttributes
		Dim tempString As String = String.Empty
		oCustParam = New BOMLookupRoutineAttributes(SourceWindow,AssemblyID)
		
		Dim bRuleSatisfied As Boolean = True
		
		If bRuleSatisfied Then
			' The routine's result is returned as is and logged under part ID 71661.
			tempString = CustomBOMValue("GETCURRENTAINST910",New CustomBOMValueParam(oCustParam))
			retValue = tempString
			AddHistoryLogEntryCustomFunctionRule(71661, retValue, AssemblyID, -1, PartID,-1, BomHistoryActions.Calculated, BomHistoryTargets.Part,"GETCURRENTAINST910")
		End If

		Return retValue
	End Function
#End Region

#Region " Rule 133 - Trim  --- Template Part ID:71663, Old Standard/LUT Part ID:71663, New Standard/LUT Part ID:71663 "
	
	''' <summary>
	''' Rule 133 takes its whole value from GETCURRENTAINST911 with no condition, just like rule
	''' 182.
	''' </summary>
	Private Function GetWindowPartIDValue_Case133(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
		'133 Trim  = Custom Function
		'133 Trim  = Enter custom function Name / Parameters / Conditional Values
		'	Conditional GETCURRENTAINST911
		'
		Dim retValue As String = String.Empty
		Dim win As WeltaRia.AWindow = SourceWindow
		Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
		Dim grillApp As WeltaRia.AGrilleApp = Nothing
		
		vswrap = win.ParentWrapping
		grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
		oRule.Window = win
		oRule.Wrapping = vswrap
		oRule.GrilleApp = grillApp
		Dim oCustParam As BOMLookupRoutineAttributes
		Dim tempString As String = String.Empty
		oCustParam = New BOMLookupRoutineAttributes(SourceWindow,AssemblyID)
		
		Dim bRuleSatisfied As Boolean = True
		
		If bRuleSatisfied Then
			' Logged under part ID 71663. The routine name, not the part ID, decides which
			' computation runs.
			tempString = CustomBOMValue("GETCURRENTAINST911",New CustomBOMValueParam(oCustParam))
			retValue = tempString
			AddHistoryLogEntryCustomFunctionRule(71663, retValue, AssemblyID, -1, PartID,-1, BomHistoryActions.Calculated, BomHistoryTargets.Part,"GETCURRENTAINST911")
		End If

		Return retValue
	End Function
#End Region

#Region " Rule 138 - Hartman Upward Ext PN --- Template Part ID:70497, Old Standard/LUT Part ID:70497, New Standard/LUT Part ID:70497 "
	
	''' <summary>
	''' Returns the result of GETCURRENTAINST891 only when the grille app's iGAI value is neither 0
	''' nor 10. Otherwise it returns an empty string.
	''' </summary>
	Private Function GetWindowPartIDValue_Case138(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'Template Comments
'138 Hartman Upward Ext PN = Custom Function
'? +: Case iGAI
'	Constant 0
'	Case Where
'	Constant Does Not Equal
'	Constant 10
'138 Hartman Upward Ext PN = Enter custom function Name / Parameters / Conditional Values
'	Conditional GETCURRENTAINST891
'
        Dim retValue As String = String.Empty
        Dim win As WeltaRia.AWindow = SourceWindow
        Dim vswrap As WeltaRia.MIREVELWrapping = Nothing
        Dim grillApp As WeltaRia.AGrilleApp = Nothing
        vswrap = win.ParentWrapping
        grillApp = win.Grilleapp
		Dim oRule As BOMRule = New BOMRule
        oRule.Window = win
        oRule.Wrapping = vswrap
        oRule.GrilleApp = grillApp
        Dim tempString As String = String.Empty
        Dim bRuleSatisfied As Boolean
        ' The condition reads the grille app, not the window, so appProps wraps grillApp taken
        ' from SourceWindow.
        Dim appProps As New GrilleAppInfo_WNPC138(grillApp)
        Dim oCustParam As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow,AssemblyID)
        ' For example, iGAI 5 passes both tests, while 0 fails here and 10 fails on the next line.
        bRuleSatisfied = (appProps.iGAI <> 0)
        bRuleSatisfied = (bRuleSatisfied AndAlso (appProps.iGAI <> 10))
        If bRuleSatisfied Then
            ' Runs only when both iGAI tests passed. The routine gets the same window and assembly
            ' context as the other custom rules.
            tempString = CustomBOMValue("GETCURRENTAINST891",New CustomBOMValueParam(oCustParam))
            retValue = tempString
            AddHistoryLogEntryCustomFunctionRule(70497, retValue, AssemblyID, -1, PartID,-1, BomHistoryActions.Calculated, BomHistoryTargets.Part,"GETCURRENTAINST891")
        End If		
        ' When the condition fails, retValue is still String.Empty and no history entry has been
        ' written.
        Return retValue
	End Function
#End Region


#End Region


End Class
