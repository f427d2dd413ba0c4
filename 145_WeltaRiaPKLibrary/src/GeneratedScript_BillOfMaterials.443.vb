' Builds bill-of-materials part ID strings for windows, with one private function per case number.
' Each function joins fixed text fragments and values fetched through DataAccess.LookupAttribute.
' Each case entry copies the window, its ParentWrapping and its GrilleApp into a fresh BOMRule,
' and wraps the window in a case-specific WindowInfo object whose properties supply the series ID
' and questionnaire answers. Before an answer is read or looked up, SetMainProperties (and
' SetLookupProperties for lookups) is called on that shared BOMRule, so each CSRuleVariableValue
' call receives the rule currently being applied. Pieces that depend on series or answers go to
' helper functions that take the running string and return it extended or replaced, and each
' fragment is followed by a history log call that records the accumulated value.
Imports WeltaRia.ObjectGeometry
Imports WeltaRia.PKLibrary.Utilities
Imports WeltaRia.BOMSharedLibrary
Imports WeltaRia.PKLibrary.BOM

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Generated Window PartID Values "

    ''' <summary>
    ''' Entry for case 355: returns an empty string unless the wrapped window's series is 1 or 18,
    ''' in which case the matching helper builds the whole ID. Both helpers assign rc outright on
    ''' their first step, so the empty returnCode passed in has no effect on the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case355(Byval SourceWindow as AWindow, Byval AssemblyID as Integer, Byval PartID as Integer) as String
        Dim returnCode As String = string.empty
        Dim CallingWindow As AWindow = SourceWindow, ParentWrapping As MIREVELWrapping = Nothing, GrilleApp As AGrilleApp = Nothing
        ParentWrapping = CallingWindow.ParentWrapping
        GrilleApp = CallingWindow.Grilleapp
        Dim oRule As New BOMRule
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

        oRule.Window = CallingWindow :        oRule.Wrapping = ParentWrapping :        oRule.GrilleApp = GrilleApp
        
        ' A single WindowInfo_WNPC355 instance is created here and handed to every helper, so all
        ' series and answer checks in this case read the same object.
        Dim winProps As New WindowInfo_WNPC355(CallingWindow)
        if winProps.iSeriesID = 1 then
			returnCode = GetWindowPartIDValue_Case355_R73428(AssemblyID, PartID, returnCode, oRule, winProps)
		End If
        ' The two series tests are separate Ifs rather than ElseIf; a series other than 1 or 18
        ' falls through both and returns the empty string.
        if winProps.iSeriesID = 18 then
			returnCode = GetWindowPartIDValue_Case355_R73429(AssemblyID, PartID, returnCode, oRule, winProps)
		End If
        Return returnCode
    End Function

    ''' <summary>
    ''' Series 1 ID: 'TH__', then the code looked up for the interior aluminum base color answer in
    ''' table 452, then 'TTI'. A lookup result of X gives 'TH__XTTI'. The series test is repeated
    ''' inside, so a call for another series returns rc as passed in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case355_R73428(Byval AssemblyID as Integer, Byval PartID as Integer, Byval rc as string, Byval oRule as BOMRule, Byval winProps as WindowInfo_WNPC355) as String
        Dim returnCode As String = string.empty
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

		if winProps.iSeriesID = 1 then
		myValue = "TH__"
		returnCode = myValue
		 ' rc is overwritten, not appended to, which discards the caller's value; the ADD action
		 ' marks the start of a new ID, while later fragments log as LOOKUP with the accumulated
		 ' string.
		 rc = returnCode : AddHistoryLogEntryStandardValueRule(60803, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "TH__")

		' The rule ID, the case number and the lookup table are set before the answer is read, so
		' the oRule handed to CSRuleVariableValue carries this rule's settings.
		oRule.SetMainProperties(60804, 0, 0, 355, 0, 0) : oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
		dim myLookupText as string = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Window, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Interior Aluminum Base Color"))
		' The table ID string given to LookupAttribute matches the second argument of
		' SetLookupProperties above; keep the two in step when changing the table.
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "452") : rc += myValue : AddHistoryLogEntryLookupTableRule(60804, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Slider Aluminum Interior Color Code") 


		myValue = "TTI"
		 ' Constant fragments are logged with the LOOKUP action and the fragment itself as the
		 ' label, the same way as table lookups.
		 rc += myValue : AddHistoryLogEntryStandardValueRule(60805, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "TTI")


		End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 18 ID: starts 'LH__', and the Luma frame vintage answer picks the tail. 'Insulbar
    ''' Frame' or 'Unanswered' adds the simplified color code, 'C' and 'TTL-I'; 'Pre August 2017'
    ''' adds the table 452 code and 'ETT'; any other answer leaves only 'LH__'. The vintage checks
    ''' sit outside the series If, so for another series they would append to the incoming rc.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case355_R73429(Byval AssemblyID as Integer, Byval PartID as Integer, Byval rc as string, Byval oRule as BOMRule, Byval winProps as WindowInfo_WNPC355) as String
        Dim returnCode As String = string.empty
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

		if winProps.iSeriesID = 18 then
		myValue = "LH__"
		returnCode = myValue
		 rc = returnCode : AddHistoryLogEntryStandardValueRule(60906, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "LH__")

		End If
        ' This condition-only rule is set with a zero case number; the helper it calls resets
        ' oRule to its own lookup rule with case 355.
        oRule.SetMainProperties(83568, 0, 0, 0, 0, 0) 

		' The answer is fetched once for each compared value. With a simplified color lookup of X,
		' the result becomes 'LH__XCTTL-I'.
		if CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_LumaFrameVintageAnswer", RuleVariableTypes.Window, winProps.QV4_Frame_LumaFrameVintageAnswer, RuleSections.Condition, "Frame", "Luma Frame Vintage")) = "Insulbar Frame" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_LumaFrameVintageAnswer", RuleVariableTypes.Window, winProps.QV4_Frame_LumaFrameVintageAnswer, RuleSections.Condition, "Frame", "Luma Frame Vintage")) = "Unanswered" then
		rc = GetWindowPartIDValue_Case355_R83568(AssemblyID, PartID, rc, oRule, winProps)
End If
		oRule.SetMainProperties(83570, 0, 0, 0, 0, 0) 

		' Tested against rc as the first branch left it. One answer cannot equal both 'Insulbar
		' Frame'/'Unanswered' and 'Pre August 2017', so a consistent answer adds only one tail.
		if CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_LumaFrameVintageAnswer", RuleVariableTypes.Window, winProps.QV4_Frame_LumaFrameVintageAnswer, RuleSections.Condition, "Frame", "Luma Frame Vintage")) = "Pre August 2017" then
		rc = GetWindowPartIDValue_Case355_R83570(AssemblyID, PartID, rc, oRule, winProps)
End If
        Return rc
    End Function

    ''' <summary>
    ''' Tail for Insulbar or unanswered vintage: the simplified interior color code from table 453,
    ''' then 'C' and 'TTL-I', each logged under its own rule ID. The If True block always runs, so
    ''' the caller's vintage condition is the only gate.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case355_R83568(Byval AssemblyID as Integer, Byval PartID as Integer, Byval rc as string, Byval oRule as BOMRule, Byval winProps as WindowInfo_WNPC355) as String
        Dim returnCode As String = string.empty
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

		oRule.SetMainProperties(83567, 0, 0, 355, 0, 0) : if True then
		 oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified") : 		dim myLookupText as string = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Window, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Interior Aluminum Base Color"))
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "453") : rc += myValue : AddHistoryLogEntryLookupTableRule(83567, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Slider Aluminum Interior Color Code Simplified") 


		myValue = "C"
		 rc += myValue : AddHistoryLogEntryStandardValueRule(83572, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "C")


		myValue = "TTL-I"
		 rc += myValue : AddHistoryLogEntryStandardValueRule(83536, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "TTL-I")


		End If
        Return rc
    End Function

    ''' <summary>
    ''' Tail for pre-August 2017 vintage: it uses the same table 452 lookup and interior aluminum
    ''' answer as the series 1 helper, followed by 'ETT', so only the prefix and suffix differ from
    ''' that ID.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case355_R83570(Byval AssemblyID as Integer, Byval PartID as Integer, Byval rc as string, Byval oRule as BOMRule, Byval winProps as WindowInfo_WNPC355) as String
        Dim returnCode As String = string.empty
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

		oRule.SetMainProperties(83569, 0, 0, 355, 0, 0) : if True then
		 oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code") : 		dim myLookupText as string = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Window, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Interior Aluminum Base Color"))
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "452") : rc += myValue : AddHistoryLogEntryLookupTableRule(83569, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Slider Aluminum Interior Color Code") 


		myValue = "ETT"
		 rc += myValue : AddHistoryLogEntryStandardValueRule(83571, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "ETT")


		End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry for case 345: always builds 'A---', the PVC base color code and 'CDBS-', may add a
    ''' lock letter, and for certain series and answers hands the string to a helper that replaces
    ''' it with a 'B---' form.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case345(Byval SourceWindow as AWindow, Byval AssemblyID as Integer, Byval PartID as Integer) as String
        Dim returnCode As String = string.empty
        Dim CallingWindow As AWindow = SourceWindow, ParentWrapping As MIREVELWrapping = Nothing, GrilleApp As AGrilleApp = Nothing
        ParentWrapping = CallingWindow.ParentWrapping
        GrilleApp = CallingWindow.Grilleapp
        Dim oRule As New BOMRule
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

        oRule.Window = CallingWindow :        oRule.Wrapping = ParentWrapping :        oRule.GrilleApp = GrilleApp
        dim tempMainString as string = string.Empty : dim sectionString as string = "" 
        Dim winProps As New WindowInfo_WNPC345(CallingWindow)
        if (True) = True then
 ' The (True) = True guard always holds, so the prefix, the lookup and 'CDBS-' are added for every
 ' window in this case.
 tempMainString = "A---" : returnCode = tempMainString : AddHistoryLogEntryStandardValueRule(80317, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "A---")


		oRule.SetMainProperties(80318, 0, 0, 345, 0, 0) : oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
		dim myLookupText as string = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Window, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "450") : returnCode += myValue : AddHistoryLogEntryLookupTableRule(80318, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Slider PVC Base Color Code") 


		tempMainString = "CDBS-" : returnCode += tempMainString : AddHistoryLogEntryStandardValueRule(86570, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "CDBS-")


		end if

        ' The rule ID is set before its condition is evaluated, and the same ID is reused in the
        ' history entry when the letter is appended.
        oRule.SetMainProperties(60736, 0, 0, 345, 0, 0) 

		' AndAlso binds tighter than OrElse in VB, so this reads as series 4, or series 5 with a
		' regular backplate lock. Series 4 gets 'S' whatever its lock type; with lookup X that
		' gives 'A---XCDBS-S'.
		if winProps.iSeriesID = 4 OrElse
winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" then
		returnCode += "S" :  AddHistoryLogEntryStandardValueRule(60736, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "S")

End If
		' Same shape as the previous rule for series 22 and 21: series 22 always gets 'S', and
		' series 21 gets it only with a regular backplate.
		oRule.SetMainProperties(88485, 0, 0, 345, 0, 0) 

		if winProps.iSeriesID = 22 OrElse
winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" then
		returnCode += "S" :  AddHistoryLogEntryStandardValueRule(88485, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "S")

End If
		oRule.SetMainProperties(60737, 0, 0, 345, 0, 0) 

		' 'M' covers series 5 with a D backplate or a one- or two-point mortise lock, plus series
		' 18, 2 and 19 unconditionally. Doubled quotes are VB escaping, so the compared text holds
		' quote marks around D. For series 5 the 'S' and 'M' rules test different lock answers, so
		' a consistent answer adds one letter or none.
		if winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" OrElse
winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise One Point" OrElse
winProps.iSeriesID = 5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise Two Point" OrElse
winProps.iSeriesID = 18 OrElse
winProps.iSeriesID = 2 OrElse
winProps.iSeriesID = 19 then
		returnCode += "M" :  AddHistoryLogEntryStandardValueRule(60737, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "M")

End If
		oRule.SetMainProperties(88486, 0, 0, 345, 0, 0) 

		' Series 21 counterpart of the previous rule, with series 23 and 24 added unconditionally.
		if winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" OrElse
winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise One Point" OrElse
winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.Window, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise Two Point" OrElse
winProps.iSeriesID = 23 OrElse
winProps.iSeriesID = 24 then
		returnCode += "M" :  AddHistoryLogEntryStandardValueRule(88486, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "M")

End If
		' Condition-only rule with a zero case number; the helper resets oRule to rule 80314 with
		' case 345 before its lookup.
		oRule.SetMainProperties(80312, 0, 0, 0, 0, 0) 

		' The door model is compared to 'Eclispe' exactly as spelled here, so the stored answer
		' must match that text. Series 6 qualifies without any answer check.
		if winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Garden_DoorModelAnswer", RuleVariableTypes.Window, winProps.QV6_Garden_DoorModelAnswer, RuleSections.Condition, "Garden", "Door Model")) = "Eclispe" OrElse
winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Garden_DoorModelAnswer", RuleVariableTypes.Window, winProps.QV6_Garden_DoorModelAnswer, RuleSections.Condition, "Garden", "Door Model")) = "Eclispe" OrElse
winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_GlassTypeAnswer", RuleVariableTypes.Window, winProps.QV8_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" OrElse
winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_GlassTypeAnswer", RuleVariableTypes.Window, winProps.QV8_Glass_GlassTypeAnswer, RuleSections.Condition, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" OrElse
winProps.iSeriesID = 6 then
		' The helper overwrites returnCode instead of extending it, so the 'A---' ID and any 'S'
		' or 'M' added above drop out of the result, although their history entries were already
		' written. For series 2 with Eclispe and lookup X, the result is 'B---XCDBS-L' instead of
		' 'A---XCDBS-M'.
		returnCode = GetWindowPartIDValue_Case345_R80312(AssemblyID, PartID, returnCode, oRule, winProps)
End If
        Return returnCode
    End Function

    ''' <summary>
    ''' Builds the alternative ID 'B---', then the PVC base color code from table 450, then
    ''' 'CDBS-L'. It starts from scratch whatever rc holds, and logs under rule IDs separate from
    ''' the 'A---' path.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case345_R80312(Byval AssemblyID as Integer, Byval PartID as Integer, Byval rc as string, Byval oRule as BOMRule, Byval winProps as WindowInfo_WNPC345) as String
        Dim returnCode As String = string.empty
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

        dim tempMainString as string = string.Empty : dim sectionString as string = "" 
        if (True) = True then
 tempMainString = "B---" : rc = tempMainString : AddHistoryLogEntryStandardValueRule(80313, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "B---")


		oRule.SetMainProperties(80314, 0, 0, 345, 0, 0) : oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
		dim myLookupText as string = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Window, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "450") : rc += myValue : AddHistoryLogEntryLookupTableRule(80314, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Slider PVC Base Color Code") 


		tempMainString = "CDBS-L" : rc += tempMainString : AddHistoryLogEntryStandardValueRule(86572, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "CDBS-L")


		end if

        Return rc
    End Function

    ''' <summary>
    ''' Entry for case 347: always returns 'R---', then the PVC base color code from table 450, then
    ''' 'FTTS'. A lookup of X gives 'R---XFTTS'.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case347(Byval SourceWindow as AWindow, Byval AssemblyID as Integer, Byval PartID as Integer) as String
        Dim returnCode As String = string.empty
        Dim CallingWindow As AWindow = SourceWindow, ParentWrapping As MIREVELWrapping = Nothing, GrilleApp As AGrilleApp = Nothing
        ParentWrapping = CallingWindow.ParentWrapping
        GrilleApp = CallingWindow.Grilleapp
        Dim oRule As New BOMRule
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

        oRule.Window = CallingWindow :        oRule.Wrapping = ParentWrapping :        oRule.GrilleApp = GrilleApp
        dim tempMainString as string = string.Empty : dim sectionString as string = "" 
        Dim winProps As New WindowInfo_WNPC347(CallingWindow)
        if (True) = True then
 tempMainString = "R---" : returnCode = tempMainString : AddHistoryLogEntryStandardValueRule(60720, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "R---")


		oRule.SetMainProperties(60721, 0, 0, 347, 0, 0) : oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
		dim myLookupText as string = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Window, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "450") : returnCode += myValue : AddHistoryLogEntryLookupTableRule(60721, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Slider PVC Base Color Code") 


		tempMainString = "FTTS" : returnCode += tempMainString : AddHistoryLogEntryStandardValueRule(60722, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "FTTS")


		end if

        Return returnCode
    End Function

    ''' <summary>
    ''' Entry for case 346: 'R---', the PVC base color code, 'FTW-', then the frame jamb depth code
    ''' from table 289. Lookups X and Y give 'R---XFTW-Y'.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case346(Byval SourceWindow as AWindow, Byval AssemblyID as Integer, Byval PartID as Integer) as String
        Dim returnCode As String = string.empty
        Dim CallingWindow As AWindow = SourceWindow, ParentWrapping As MIREVELWrapping = Nothing, GrilleApp As AGrilleApp = Nothing
        ParentWrapping = CallingWindow.ParentWrapping
        GrilleApp = CallingWindow.Grilleapp
        Dim oRule As New BOMRule
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

        oRule.Window = CallingWindow :        oRule.Wrapping = ParentWrapping :        oRule.GrilleApp = GrilleApp
        dim tempMainString as string = string.Empty : dim sectionString as string = "" 
        Dim winProps As New WindowInfo_WNPC346(CallingWindow)
        if (True) = True then
 tempMainString = "R---" : returnCode = tempMainString : AddHistoryLogEntryStandardValueRule(60723, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "R---")


		oRule.SetMainProperties(60724, 0, 0, 346, 0, 0) : oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
		dim myLookupText as string = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Window, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "450") : returnCode += myValue : AddHistoryLogEntryLookupTableRule(60724, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Slider PVC Base Color Code") 


		' The trailing hyphen in 'FTW-' separates it from the jamb depth code appended next.
		tempMainString = "FTW-" : returnCode += tempMainString : AddHistoryLogEntryStandardValueRule(60725, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "FTW-")


		' The rule and lookup table are switched before the second answer is read, so the jamb
		' depth lookup is logged and evaluated under rule 60726, not the color rule.
		oRule.SetMainProperties(60726, 0, 0, 346, 0, 0) : oRule.SetLookupProperties(255, 289, "Frame Jamb Depth Code")
		' myLookupText is reassigned rather than redeclared because it is already declared in this
		' If block.
		myLookupText = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseJambDepthAnswer", RuleVariableTypes.Window, winProps.QV4_Frame_BaseJambDepthAnswer, RuleSections.Lookup, "Frame", "Base Jamb Depth"))
		myValue = DataAccess.LookupAttribute(myLookupText, string.Empty, string.Empty, "289") : returnCode += myValue : AddHistoryLogEntryLookupTableRule(60726, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.LOOKUP, BomHistoryTargets.PART, "Frame Jamb Depth Code") 


		end if

        Return returnCode
    End Function

    ''' <summary>
    ''' Entry for case 348: the whole ID comes from a named custom routine instead of rules, and no
    ''' WindowInfo object is built.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case348(Byval SourceWindow as AWindow, Byval AssemblyID as Integer, Byval PartID as Integer) as String
        Dim returnCode As String = string.empty
        Dim lookupInfo As BOMLookupRoutineAttributes, CallingWindow As AWindow = SourceWindow, ParentWrapping As MIREVELWrapping = Nothing, GrilleApp As AGrilleApp = Nothing
        ParentWrapping = CallingWindow.ParentWrapping
        GrilleApp = CallingWindow.Grilleapp
        Dim oRule As New BOMRule
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

        oRule.Window = CallingWindow :        oRule.Wrapping = ParentWrapping :        oRule.GrilleApp = GrilleApp
        Dim tempMainString As String = string.Empty
        ' The routine gets the source window and the assembly ID bundled in lookupInfo; PartID is
        ' used only for the history entry.
        lookupInfo = new BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		if true then
		tempMainString = CustomBOMValue("GETCURRENTAINST886", New CustomBOMValueParam(lookupInfo))
        returnCode = tempMainString
		 ' Logged as a custom function rule, with the routine's name where other entries give a
		 ' table label or a constant.
		 AddHistoryLogEntryCustomFunctionRule(70576, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "GETCURRENTAINST886")
End If
        Return returnCode
    End Function

    ''' <summary>
    ''' Entry for case 351: a fixed ID with no parts that depend on the window or its answers.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case351(Byval SourceWindow as AWindow, Byval AssemblyID as Integer, Byval PartID as Integer) as String
        Dim returnCode As String = string.empty
        Dim CallingWindow As AWindow = SourceWindow, ParentWrapping As MIREVELWrapping = Nothing, GrilleApp As AGrilleApp = Nothing
        ParentWrapping = CallingWindow.ParentWrapping
        GrilleApp = CallingWindow.Grilleapp
        Dim oRule As New BOMRule
        Dim myValue As String = string.Empty, tempValue As String = String.Empty

        oRule.Window = CallingWindow :        oRule.Wrapping = ParentWrapping :        oRule.GrilleApp = GrilleApp
        Dim tempMainString As String = string.Empty
        if true Then
		' The whole ID is this literal, so changing it changes every part ID produced for this
		' case.
		tempMainString = "TH__WVTFB"
        returnCode = tempMainString
		 AddHistoryLogEntryStandardValueRule(60759, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.ADD, BomHistoryTargets.PART, "TH__WVTFB")
End If
        Return returnCode
    End Function

#End Region

End Class
