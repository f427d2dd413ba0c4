' Builds part ID strings for bill-of-materials window cases, with one function per case number
' that takes a window and its assembly and part IDs and returns the text for that part. Each
' top-level case function wraps the window, its parent wrapping and its grille app in a BOMRule.
' It reads configuration answers through a case-specific WindowInfo object and then either assigns
' a fixed, looked-up or custom-function value, or passes the running string to an _R helper that
' replaces or extends it. Before a rule is checked, oRule is given that rule's ID through
' SetMainProperties. After each assignment or append, a history entry records the string as it
' stands at that moment, so the log shows how the final value was built up step by step.
Imports System.Data.OleDb
Imports ZALDETIA.Utility
Imports ZALDETIA.DataServices
Imports WeltaRia
Imports WeltaRia.Utility
Imports ZALDETIA.Admin.SecurityControl

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Get Part Quantity Functions by Case "


#Region " GetWindowPartIDValue_Case549 "
    ''' <summary>
    ''' Appends a jamb-size code to the incoming string rc according to the custom jamb overall
    ''' width, using three half-open bands: (9.75, 10.5] adds "C8.25", (10.5, 11.5] adds "C9.25" and
    ''' (11.5, 12] adds "C9.75". The bands do not overlap, so at most one suffix is added. A width
    ''' of 9.75 or less, or above 12, returns rc unchanged. For example, a width of 11 falls in the
    ''' second band and yields rc &amp; "C9.25", while exactly 10.5 still belongs to the first band
    ''' because its upper bound is inclusive.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case549_R89450(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC549) As String
        Dim sRV As String = String.Empty
        'Rule Part ID: 89449
        oRule.SetMainProperties(89449, 0, 0, 549, 0, 0)
        ' The width is read twice per condition, once for each bound, and each read goes through
        ' oRule after it has been stamped with this rule's ID.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Variable, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) > 9.75 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Variable, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) <= 10.5 Then
            sRV = "C8.25"
            rc = rc & sRV
            AddHistoryLogEntryStandardValueRule(89449, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "C8.25")
        End If

        'Rule Part ID: 89451
        oRule.SetMainProperties(89451, 0, 0, 549, 0, 0)
        ' The lower bound is strict (> 10.5), so 10.5 itself is handled by the previous band and
        ' never reaches this one.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Variable, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) > 10.5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Variable, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) <= 11.5 Then
            sRV = "C9.25"
            rc = rc & sRV
            AddHistoryLogEntryStandardValueRule(89451, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "C9.25")
        End If

        'Rule Part ID: 89452
        oRule.SetMainProperties(89452, 0, 0, 549, 0, 0)
        ' Last band; anything above 12 matches no rule and leaves rc as it came in.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Variable, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) > 11.5 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Variable, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Frame, "Frame", "Custom Jamb Overall Width")) <= 12 Then
            sRV = "C9.75"
            rc = rc & sRV
            AddHistoryLogEntryStandardValueRule(89452, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "C9.75")
        End If

        ' The return value is rc, not sRV, so the caller's prefix is kept in front of whichever
        ' suffix was appended.
        Return rc
    End Function
#End Region

#Region " GetWindowPartIDValue_Case550 "
    ''' <summary>
    ''' Builds the value by concatenation: a fixed "AH__", then the base-colour code looked up in
    ''' table 450, then "CIBX", then an optional jamb-extension digit. For series 18 with an
    ''' aluminium extension, the whole string is handed to a helper that may discard it and start
    ''' again.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case550(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sRV As String = String.Empty
        Dim wndw As AWindow = SourceWindow
        Dim wndwWrap As MIREVELWrapping = Nothing
        Dim wndwGrilleApp As AGrilleApp = Nothing
        wndwWrap = wndw.ParentWrapping
        wndwGrilleApp = wndw.Grilleapp
        ' oRule carries the window, wrapping and grille app into every CSRuleVariableValue call
        ' below, so it must be filled in before any rule is evaluated.
        Dim oRule As New BOMRule
        oRule.Window = wndw
        oRule.Wrapping = wndwWrap
        oRule.GrilleApp = wndwGrilleApp

        Dim sResp As String
        Dim sRT As String = String.Empty
        sResp = ""

        ' winProps supplies the answer values fed into each RuleVariable; the rules read them
        ' through CSRuleVariableValue rather than using them directly in comparisons.
        Dim winProps As New WindowInfo_WNPC550(wndw)
        'Rule 72145
        Dim Rule72145 As Boolean = True
        ' Rule72145 is fixed at True, so this group always runs and sRV always starts with "AH__"
        ' before any other rule touches it.
        If Rule72145 Then
            'create group instance:  Group Name:PVC Color Code
            sRT = "AH__"
            sRV = sRT
            AddHistoryLogEntryStandardValueRule(72145, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "AH__")
            oRule.SetMainProperties(72147, 0, 0, 550, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The base-colour answer becomes the key for the lookup below; SetLookupProperties has
            ' just tied oRule to the same table number (450) that is passed to LookupAttribute.
            sResp = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Variable, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            ' Me is cast to VSAPKLibrary to reach DataAccess; if the runtime object is not a
            ' VSAPKLibrary, DirectCast throws InvalidCastException rather than returning Nothing.
            sRT = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sResp, String.Empty, String.Empty, "450")
            sRV &= sRT
            ' The lookup rule is logged as updated, not added, because it extends the "AH__"
            ' already in sRV; the entry records the cumulative string.
            AddHistoryLogEntryLookupTableRule(72147, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "Slider PVC Base Color Code")
            'part: CIBX.  serial chain: PVC Color Code
            sRT = "CIBX"
            ' "CIBX" is appended under history ID 72148, which differs from the 72147 set on oRule
            ' just before, since this step evaluates no rule variable.
            sRV &= sRT
            AddHistoryLogEntryStandardValueRule(72148, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "CIBX")
        End If
        'Rule 72149
        oRule.SetMainProperties(72149, 0, 0, 550, 0, 0)
        ' Exact string match against the answer text, including the inch mark and the
        ' parenthesised suffix; a differently worded answer will not append anything.
        Dim bRuleCheck As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Variable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)")
        If bRuleCheck Then
            sRT = "8"
            sRV &= sRT
            AddHistoryLogEntryStandardValueRule(72149, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "8")
        End If
        'Rule 72150
        oRule.SetMainProperties(72150, 0, 0, 550, 0, 0)
        ' The three jamb-extension rules test the same answer against different literals, so at
        ' most one of "8", "9" or "9.75" is appended. For example, "9 1/4\" (Extended to
        ' Interior)" gives "AH__" & lookup & "CIBX9".
        bRuleCheck = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Variable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")
        If bRuleCheck Then
            sRT = "9"
            sRV &= sRT
            AddHistoryLogEntryStandardValueRule(72150, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "9")
        End If
        'Rule 86656
        oRule.SetMainProperties(86656, 0, 0, 550, 0, 0)
        bRuleCheck = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Variable, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)")
        If bRuleCheck Then
            sRT = "9.75"
            sRV &= sRT
            AddHistoryLogEntryStandardValueRule(86656, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "9.75")
        End If
        'Rule 84291
        oRule.SetMainProperties(84291, 0, 0, 0, 0, 0)
        ' Both the series ID and the extension-material answer must match; AndAlso skips reading
        ' the answer when the series is not 18.
        If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_LumaExtensionMaterialAnswer", RuleVariableTypes.Variable, winProps.QV5_Frame_LumaExtensionMaterialAnswer, RuleSections.Frame, "Frame", "Luma Extension Material")) = "Aluminum" Then
            ' The helper receives the string built so far and its result replaces sRV completely,
            ' so everything above may be overwritten depending on the assembly.
            sRV = GetWindowPartIDValue_Case550_R84291(AssemblyID, PartID, sRV, oRule, winProps)
        End If

        ' Without the series-18 aluminium branch, the result is the "AH__" / colour / "CIBX" /
        ' digit string built above.
        Return sRV
    End Function
    ''' <summary>
    ''' Rebuilds the part ID for aluminium extensions. Assemblies 216 and 217 restart rc as "AH__"
    ''' and add the interior colour from table 452. Assemblies 214 and 215 restart it as "AV__" and
    ''' add the table-453 code plus "C". Every assembly then gets "AFE-1.375". For example, assembly
    ''' 214 yields "AV__" &amp; lookup453 &amp; "C" &amp; "AFE-1.375". Any other assembly keeps the
    ''' incoming rc and only gains the "AFE-1.375" suffix.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case550_R84291(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC550) As String
        Dim sRV As String = String.Empty
        Dim sRT As String
        sRT = ""
        ' Assigning rc here, instead of appending, throws away the string passed in by the caller
        ' for these four assemblies.
        If AssemblyID = 216 OrElse AssemblyID = 217 Then
            sRV = "AH__"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(84290, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "AH__")
        End If
        If AssemblyID = 214 OrElse AssemblyID = 215 Then
            sRV = "AV__"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(84292, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "AV__")
        End If

        'Main Rule Part ID: 84293
        oRule.SetMainProperties(84293, 0, 0, 550, 0, 0)
        ' Same assembly test as the prefix above, so the "AH__" prefix is always paired with the
        ' table-452 colour code.
        If AssemblyID = 216 OrElse AssemblyID = 217 Then
            oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
            sRT = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Variable, winProps.QV6_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color"))
            sRV = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sRT, String.Empty, String.Empty, "452")
            rc &= sRV
            AddHistoryLogEntryLookupTableRule(84293, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "Slider Aluminum Interior Color Code")
        End If
        'Main Rule Part ID: 84323
        oRule.SetMainProperties(84323, 0, 0, 550, 0, 0)
        ' Assemblies 214 and 215 use the simplified table 453 and get an extra "C" after the
        ' colour code.
        If AssemblyID = 214 OrElse AssemblyID = 215 Then
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            sRT = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Variable, winProps.QV6_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color"))
            sRV = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sRT, String.Empty, String.Empty, "453")
            rc &= sRV
            AddHistoryLogEntryLookupTableRule(84323, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "Slider Aluminum Interior Color Code Simplified")
            'part: C.  serial chain: Frame -> Interior Aluminum Color Code Simplified
            sRV = "C"
            rc &= sRV
            AddHistoryLogEntryStandardValueRule(84324, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "C")
        End If
        'Main Rule Part ID: 84294
        If True Then
            ' The If True block always appends "AFE-1.375", whatever the assembly, as the final
            ' piece of the string.
            sRV = "AFE-1.375"
            rc &= sRV
            AddHistoryLogEntryStandardValueRule(84294, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "AFE-1.375")
        End If
        ' The return value is rc, the running string; sRV only holds the last piece added.
        Return rc
    End Function
#End Region

#Region " GetWindowPartIDValue_Case540 "
    ''' <summary>
    ''' Returns the result of the custom BOM function "GETCURRENTAINST893", called with the window
    ''' and assembly ID wrapped in BOMLookupRoutineAttributes. No condition is checked, because
    ''' Rule70462 is always True.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case540(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sRV As String = String.Empty
        Dim wndw As AWindow = SourceWindow
        Dim wndwWrap As MIREVELWrapping = Nothing
        Dim wndwGrilleApp As AGrilleApp = Nothing
        wndwWrap = wndw.ParentWrapping
        wndwGrilleApp = wndw.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wndw
        oRule.Wrapping = wndwWrap
        oRule.GrilleApp = wndwGrilleApp

        Dim sRT As String = String.Empty
        Dim args As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Rule 70462
        Dim Rule70462 As Boolean = True
        If Rule70462 Then
            'create group instance:  Group Name:Windows
            sRT = CustomBOMValue("GETCURRENTAINST893", New CustomBOMValueParam(args))
            sRV = sRT
            AddHistoryLogEntryCustomFunctionRule(70462, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "GETCURRENTAINST893")
        End If

        Return sRV
    End Function
#End Region

#Region " GetWindowPartIDValue_Case536 "
    ''' <summary>
    ''' Returns the value of the custom BOM function "GETCURRENTAINST885" for this window and
    ''' assembly; the rule flag is fixed at True, so the call always happens.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case536(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sRV As String = String.Empty
        Dim wndw As AWindow = SourceWindow
        Dim wndwWrap As MIREVELWrapping = Nothing
        Dim wndwGrilleApp As AGrilleApp = Nothing
        wndwWrap = wndw.ParentWrapping
        wndwGrilleApp = wndw.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wndw
        oRule.Wrapping = wndwWrap
        oRule.GrilleApp = wndwGrilleApp

        Dim sRT As String = String.Empty
        Dim args As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Rule 70566
        Dim Rule70566 As Boolean = True
        If Rule70566 Then
            'create group instance:  Group Name:Windows
            sRT = CustomBOMValue("GETCURRENTAINST885", New CustomBOMValueParam(args))
            sRV = sRT
            AddHistoryLogEntryCustomFunctionRule(70566, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "GETCURRENTAINST885")
        End If

        Return sRV
    End Function
#End Region

#Region " GetWindowPartIDValue_Case538 "
    ''' <summary>
    ''' Starts from the custom function "GETCURRENTAINST878" and replaces the result with
    ''' "PTO_GRILLS" when the custom condition "AcI877Cpto" holds.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case538(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sRV As String = String.Empty
        Dim wndw As AWindow = SourceWindow
        Dim wndwWrap As MIREVELWrapping = Nothing
        Dim wndwGrilleApp As AGrilleApp = Nothing
        wndwWrap = wndw.ParentWrapping
        wndwGrilleApp = wndw.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wndw
        oRule.Wrapping = wndwWrap
        oRule.GrilleApp = wndwGrilleApp

        Dim sRT As String = String.Empty
        Dim winProps As New WindowInfo_WNPC538(wndw)
        Dim args As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Rule 70544
        Dim Rule70544 As Boolean = True
        If Rule70544 Then
            'create group instance:  Group Name:Windows
            sRT = CustomBOMValue("GETCURRENTAINST878", New CustomBOMValueParam(args))
            sRV = sRT
            AddHistoryLogEntryCustomFunctionRule(70544, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "GETCURRENTAINST878")
        End If
        'Rule 70614
        If winProps.CFNotSet_AcI877Cpto Then
            ' The condition result is cached on winProps, and the NotSet flag is cleared so later
            ' reads on the same winProps skip the call. winProps is created inside this function,
            ' so the cache only lasts for one call.
            winProps.CF_AcI877Cpto = Me.CustomCondition("AcI877Cpto", New CustomBOMValueConditionParam(args))
            winProps.CFNotSet_AcI877Cpto = False
        End If
        ' A true condition overrides the custom-function value with the fixed part name; a false
        ' one leaves the custom-function value as the result.
        Dim CustomFunctionCheck As Boolean = winProps.CF_AcI877Cpto
        If CustomFunctionCheck Then
            'part: PTO_GRILLS.
            sRT = "PTO_GRILLS"
            ' Plain assignment, not append, so the "GETCURRENTAINST878" value is discarded when
            ' this rule fires.
            sRV = sRT
            AddHistoryLogEntryStandardValueRule(70614, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "PTO_GRILLS")
        End If

        Return sRV
    End Function
#End Region

#Region " GetWindowPartIDValue_Case542 "
    ''' <summary>
    ''' Chooses between two helpers by series ID: series 21 to 24 go to R88706, and every other
    ''' series goes to R88707. The two tests are exact complements, so exactly one helper runs and
    ''' its result becomes the return value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case542(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sRV As String = String.Empty
        Dim wndw As AWindow = SourceWindow
        Dim wndwWrap As MIREVELWrapping = Nothing
        Dim wndwGrilleApp As AGrilleApp = Nothing
        wndwWrap = wndw.ParentWrapping
        wndwGrilleApp = wndw.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wndw
        oRule.Wrapping = wndwWrap
        oRule.GrilleApp = wndwGrilleApp

        Dim winProps As New WindowInfo_WNPC542(wndw)
        'Rule 88707
        Dim bRuleCheck As Boolean = winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24
        If bRuleCheck Then
            sRV = GetWindowPartIDValue_Case542_R88707(AssemblyID, PartID, sRV, oRule, winProps)
        End If
        'Rule 88706
        bRuleCheck = winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24
        ' This test is the negation of the previous one, so it cannot also be true once R88707 has
        ' run.
        If bRuleCheck Then
            sRV = GetWindowPartIDValue_Case542_R88706(AssemblyID, PartID, sRV, oRule, winProps)
        End If

        Return sRV
    End Function
    ''' <summary>
    ''' Ignores its rule inputs and always returns "AA-68WDIXB9.75", logged under history ID 88703.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case542_R88707(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC542) As String
        Dim sRV As String = String.Empty
        Dim bRuleCheck As Boolean = True
        If bRuleCheck Then
            'part: AA-68WDIXB9.75
            sRV = "AA-68WDIXB9.75"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(88703, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "AA-68WDIXB9.75")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Picks a jamb part from the jamb-width answers. "6 5/8\"", or "Other" with an 8 1/4"
    ''' extension, gives "A-68WDIXB8.25". "Other" with either of the two 9-inch-range extension
    ''' texts gives "A-68WDIXB9.75". If nothing matches, it returns the rc passed in, which from the
    ''' caller is empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case542_R88706(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC542) As String
        Dim sRV As String = String.Empty

        'Rule Part ID: 88705
        oRule.SetMainProperties(88705, 0, 0, 542, 0, 0)
        ' First test: a standard 6 5/8" jamb width is enough on its own.
        Dim bRuleCheck As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Variable, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8"""
        ' Only evaluated when the first test failed; both answers must match, and the extension
        ' text must match character for character.
        If Not bRuleCheck Then bRuleCheck = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Variable, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Variable, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)"
        If bRuleCheck Then
            'part: A-68WDIXB8.25
            sRV = "A-68WDIXB8.25"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(88705, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "A-68WDIXB8.25")
        End If
        'Rule Part ID: 88708
        oRule.SetMainProperties(88708, 0, 0, 542, 0, 0)
        ' The two alternatives compare against different literal forms of the extension answer,
        ' one without parentheses and one with, so both wordings lead to the same part.
        bRuleCheck = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Variable, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Variable, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/2"" Extended to Interior"
        ' Runs only if the 9 1/2" form did not match.
        If Not bRuleCheck Then bRuleCheck = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Variable, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Variable, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)"
        If bRuleCheck Then
            'part: A-68WDIXB9.75
            sRV = "A-68WDIXB9.75"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(88708, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "A-68WDIXB9.75")
        End If
        ' The conditions above are mutually exclusive on the extension text, so at most one part
        ' name ends up in rc.
        Return rc
    End Function
#End Region

#Region " GetWindowPartIDValue_Case543 "
    ''' <summary>
    ''' Always returns the fixed part "SDLSPACER", because Rule70934 is hard-set to True.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case543(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sRV As String = String.Empty
        Dim wndw As AWindow = SourceWindow
        Dim wndwWrap As MIREVELWrapping = Nothing
        Dim wndwGrilleApp As AGrilleApp = Nothing
        wndwWrap = wndw.ParentWrapping
        wndwGrilleApp = wndw.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wndw
        oRule.Wrapping = wndwWrap
        oRule.GrilleApp = wndwGrilleApp

        Dim sRT As String = String.Empty
        'Rule 70934
        Dim Rule70934 As Boolean = True
        If Rule70934 Then
            'part: SDLSPACER.
            sRT = "SDLSPACER"
            sRV = sRT
            AddHistoryLogEntryStandardValueRule(70934, sRV, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "SDLSPACER")
        End If

        Return sRV
    End Function
#End Region

#Region " GetWindowPartIDValue_Case544 "
    ''' <summary>
    ''' Routes on the security-bar answer: "Security Bar" goes to R90612, and the white or black
    ''' adjustable bar goes to R90614. A single answer cannot equal two of these literals, so at
    ''' most one helper runs. Any other answer returns an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case544(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim sRV As String = String.Empty
        Dim wndw As AWindow = SourceWindow
        Dim wndwWrap As MIREVELWrapping = Nothing
        Dim wndwGrilleApp As AGrilleApp = Nothing
        wndwWrap = wndw.ParentWrapping
        wndwGrilleApp = wndw.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wndw
        oRule.Wrapping = wndwWrap
        oRule.GrilleApp = wndwGrilleApp

        Dim winProps As New WindowInfo_WNPC544(wndw)
        'Rule 90612
        oRule.SetMainProperties(90612, 0, 0, 0, 0, 0)
        ' Exact match; the adjustable bar answers also contain "Security Bar" but do not equal it,
        ' so they do not trigger this rule.
        Dim bRuleCheck As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Variable, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.Frame, "Hardware", "Security Bar")) = "Security Bar"
        If bRuleCheck Then
            sRV = GetWindowPartIDValue_Case544_R90612(AssemblyID, PartID, sRV, oRule, winProps)
        End If
        'Rule 90614
        oRule.SetMainProperties(90614, 0, 0, 0, 0, 0)
        bRuleCheck = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Variable, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.Frame, "Hardware", "Security Bar")) = "Adjustable Security Bar White"
        ' Checked only when the white variant did not match; either colour sends control to the
        ' same helper.
        If Not bRuleCheck Then bRuleCheck = CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_SecurityBarAnswer", RuleVariableTypes.Variable, winProps.QV2_Hardware_SecurityBarAnswer, RuleSections.Frame, "Hardware", "Security Bar")) = "Adjustable Security Bar Black"
        If bRuleCheck Then
            sRV = GetWindowPartIDValue_Case544_R90614(AssemblyID, PartID, sRV, oRule, winProps)
        End If

        Return sRV
    End Function
    ''' <summary>
    ''' Builds a tubing part ID: a series prefix ("SH" for 5 or 21, "RH" for 4 or 22, "BH" for 6, 2,
    ''' 19, 23 or 24) followed by "__WASBT". For example, series 22 gives "RH__WASBT". A series
    ''' outside these lists adds no prefix, so the result is the incoming rc (empty from the caller)
    ''' followed by "__WASBT".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case544_R90612(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC544) As String
        Dim sRV As String = String.Empty
        ' Each prefix assigns rc rather than appending, and the three series lists are disjoint,
        ' so at most one prefix survives.
        Dim bRuleCheck As Boolean = winProps.iSeriesID = 5
        If Not bRuleCheck Then bRuleCheck = winProps.iSeriesID = 21
        If bRuleCheck Then
            'create group instance:  Group Name:SH
            sRV = "SH"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(71727, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "SH")
        End If
        bRuleCheck = winProps.iSeriesID = 4
        If Not bRuleCheck Then bRuleCheck = winProps.iSeriesID = 22
        If bRuleCheck Then
            'create group instance:  Group Name:RH
            sRV = "RH"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(71728, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "RH")
        End If
        ' Five series share the "BH" prefix; the chained If Not lines act as an OR across them.
        bRuleCheck = winProps.iSeriesID = 6
        If Not bRuleCheck Then bRuleCheck = winProps.iSeriesID = 2
        If Not bRuleCheck Then bRuleCheck = winProps.iSeriesID = 19
        If Not bRuleCheck Then bRuleCheck = winProps.iSeriesID = 23
        If Not bRuleCheck Then bRuleCheck = winProps.iSeriesID = 24
        If bRuleCheck Then
            'create group instance:  Group Name:BH
            sRV = "BH"
            rc = sRV
            AddHistoryLogEntryStandardValueRule(71729, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.rvalue, "BH")
        End If
        'part: __WASBT.  serial chain: Remodeling Tubing
        bRuleCheck = True
        If bRuleCheck Then
            ' The suffix is appended under a forced True check, so it is present in every result
            ' of this helper.
            sRV = "__WASBT"
            rc &= sRV
            AddHistoryLogEntryStandardValueRule(71730, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.updated, BomHistoryTargets.rvalue, "__WASBT")
        End If
        ' The string returned is the prefix (if any) followed by "__WASBT"; sRV only holds the
        ' last piece.
        Return rc
    End Function

#End Region


#End Region

End Class
