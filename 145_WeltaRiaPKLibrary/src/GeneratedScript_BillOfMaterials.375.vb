' Builds window part-ID strings for a bill of materials. Each GetWindowPartIDValue_Case function
' starts from a fixed prefix and appends segments in a set order, and each segment is gated by a
' Boolean condition. A segment is either a literal, or an attribute looked up from a rule-variable
' answer through CSRuleVariableValue and DataAccess.LookupAttribute. Every segment writes a
' history entry holding its rule number and the string built so far. Case10 hands two groups of
' segments to helper functions, which take the partial string and return it extended. Custom
' conditions are computed once per winProps object and cached in its CF_ and CFNotSet_ member
' pairs.
Imports System.Math

Imports WeltaRia.PKLibrary.DataAccess


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Always returns "HH___" + "PRTWD" + "1" + the jamb depth code, because every gate is a
    ''' literal True. If the lookup returns an empty string, the result is just "HH___PRTWD1".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case7(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWall As MIREVELWrapping = Nothing
        Dim oapp As AGrilleApp = Nothing
        Dim oSource As AWindow
        dim PartIDValue As String = String.Empty
        oSource = SourceWindow
        oWall = oSource.ParentWrapping
        oapp = oSource.Grilleapp
        ' oRule carries the window, its parent wrapping and its grille app into each
        ' CSRuleVariableValue call, so all lookups below resolve against this window.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oSource
        oRule.Wrapping = oWall
        oRule.GrilleApp = oapp
        Dim lookupResults As String = ""
        Dim WindowPartIDValueResult As String = String.Empty
        ' winProps supplies the base jamb depth answer that is passed into the rule variable
        ' below.
        Dim winProps As New WindowInfo_WNPC7(oSource)

        Dim cacheValue_WindowPartIDValue As Boolean = True
        If (cacheValue_WindowPartIDValue) Then

            ' The first segment assigns rather than appends and is logged as Evaluated; each later
            ' segment appends to PartIDValue and is logged as Appended.
            WindowPartIDValueResult = "HH___"
            PartIDValue = WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(17, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Evaluated, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        cacheValue_WindowPartIDValue = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "PRTWD"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(28772, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        cacheValue_WindowPartIDValue = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "1"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(28776, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)

            ' The rule number set here (32723) is the same one passed to the lookup-table history
            ' entry below, so the lookup and its log entry refer to one rule.
            oRule.SetMainProperties(32723, 0, 0, 7, 0, 0)

            ' The attribute number given here (289) is the one passed as the last argument to
            ' LookupAttribute, so the two must be changed together.
            oRule.SetLookupProperties(255, 289, "Frame Jamb Depth Code")
            ' The resolved answer text becomes the key for the attribute lookup; whatever
            ' LookupAttribute returns is appended unchanged, including an empty string.
            lookupResults = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BaseJambDepthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BaseJambDepthAnswer, RuleSections.BOM, "Frame", "Base Jamb Depth"))
            WindowPartIDValueResult = Me.DataAccess.LookupAttribute(lookupResults, String.Empty, String.Empty, "289")
            PartIDValue = PartIDValue & WindowPartIDValueResult
            ' Lookup-table entries log the table name, not the appended value; the value can still
            ' be read from PartIDValue, which is passed as the running result.
            Me.AddHistoryLogEntryLookupTableRule(32723, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Frame Jamb Depth Code")
        End If

        Return PartIDValue
    End Function 'GetWindowPartIDValue_Case7
    ''' <summary>
    ''' Returns the constant "H-STAPLE-2" and logs one Evaluated entry. The window objects are
    ''' gathered into oRule, but no condition or lookup reads them.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case9(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWall As MIREVELWrapping = Nothing
        Dim oapp As AGrilleApp = Nothing
        Dim oSource As AWindow
        dim PartIDValue As String = String.Empty
        oSource = SourceWindow
        oWall = oSource.ParentWrapping
        oapp = oSource.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oSource
        oRule.Wrapping = oWall
        oRule.GrilleApp = oapp
        Dim WindowPartIDValueResult As String = String.Empty

        Dim cacheValue_WindowPartIDValue As Boolean = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "H-STAPLE-2"
            PartIDValue = WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(85620, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Evaluated, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If

        Return PartIDValue
    End Function 'GetWindowPartIDValue_Case9
    ''' <summary>
    ''' Builds "HH___" + frame colour code + exactly one of "P" or "V", then the output of R80328
    ''' and/or R80329. Those two helpers are chosen by the custom conditions AcI45C1p and AcI45C2p.
    ''' If AcI45C1p is false, only R80329 runs. If both conditions are true, R80328 appends first
    ''' and R80329 appends after it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case10(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oSource As AWindow = SourceWindow

        Dim oWall As MIREVELWrapping = Nothing

        Dim oapp As AGrilleApp = Nothing
        Dim PartIDValue As String = String.Empty
        Dim lookupResults As String = Nothing
        Dim WindowPartIDValueResult As String = Nothing
        Dim oSet As AWindowset = Nothing
        oWall = oSource.ParentWrapping
        oapp = oSource.Grilleapp
        ' The parent window set is needed to build wsProps, which supplies the overall frame width
        ' tested below.
        oSet = oSource.ParentWindowset

        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oSource
        oRule.Wrapping = oWall
        oRule.GrilleApp = oapp

        WindowPartIDValueResult = String.Empty
        lookupResults = ""
        Dim winProps As New WindowInfo_WNPC10(oSource)
        Dim wsProps As New WindowSetInfo_WNPC10(oSet)
        ' oAttributes wraps the window and assembly for every CustomCondition call in this
        ' function and is passed on to both helpers.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim cacheValue_WindowPartIDValue As Boolean = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "HH___"
            PartIDValue = WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(50720, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Evaluated, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        ' Rule 50721 is set before the colour lookup so that the lookup and its history entry use
        ' the same rule number.
        oRule.SetMainProperties(50721, 0, 0, 10, 0, 0)

        cacheValue_WindowPartIDValue = True
        If (cacheValue_WindowPartIDValue) Then

            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            lookupResults = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.BOM, "Color / Finish", "Frame Options Color"))
            ' The looked-up colour code follows "HH___" directly. An unmatched lookup appends
            ' whatever LookupAttribute returns.
            WindowPartIDValueResult = Me.DataAccess.LookupAttribute(lookupResults, String.Empty, String.Empty, "382")
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryLookupTableRule(50721, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Frame PVC Color Code (EntranceDoor)")
        End If
        ' Each conditional segment sets its own rule number before its condition, so the
        ' CSRuleVariableValue calls in the condition run under that rule.
        oRule.SetMainProperties(74262, 0, 0, 10, 0, 0)

        ' True only when the frame colour answer is "White (#141)" and the overall width equals
        ' 33.375, 35.375 or 37.375 exactly. These are exact Double comparisons, so a width such as
        ' 33.3751 fails. The colour variable can be resolved up to three times, once per OrElse
        ' branch, until one branch matches.
        cacheValue_WindowPartIDValue = ((CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)") AndAlso (wsProps.DV3_OverallFrameWidthValue = 33.375)) _
                    OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)") AndAlso (wsProps.DV3_OverallFrameWidthValue = 35.375)) _
                    OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)") AndAlso (wsProps.DV3_OverallFrameWidthValue = 37.375))
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "P"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(74262, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        oRule.SetMainProperties(80289, 0, 0, 10, 0, 0)

        ' AndAlso binds tighter than OrElse, so this reads (width not any of the three values)
        ' OrElse (colour not White). That is the exact negation of the "P" test, so exactly one of
        ' "P" or "V" is appended. For example, White at 35.375 gives "P", White at 36 gives "V",
        ' and any other colour at 33.375 gives "V".
        cacheValue_WindowPartIDValue = ((wsProps.DV3_OverallFrameWidthValue <> 33.375) _
                    AndAlso (wsProps.DV3_OverallFrameWidthValue <> 35.375) _
                    AndAlso (wsProps.DV3_OverallFrameWidthValue <> 37.375) _
                    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) <> "White (#141)"))
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "V"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(80289, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        ' Lazy caching: CustomCondition runs only while the CFNotSet flag is still set. The flag
        ' is then cleared, so later checks on the same winProps reuse the stored result.
        If (winProps.CFNotSet_AcI45C1p) Then
            winProps.CF_AcI45C1p = CustomCondition("AcI45C1p", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI45C1p = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_AcI45C1p
        If (cacheValue_WindowPartIDValue) Then
            ' The helper receives the current PartIDValue and returns it with its own segments
            ' appended, so the result must be assigned back.
            PartIDValue = GetWindowPartIDValue_Case10_R80328(AssemblyID, PartID, PartIDValue, oRule, winProps, wsProps, oAttributes)
        End If
        ' AcI45C2p is evaluated even when AcI45C1p was false, because both appear in the test
        ' below.
        If (winProps.CFNotSet_AcI45C2p) Then
            winProps.CF_AcI45C2p = CustomCondition("AcI45C2p", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI45C2p = False
        End If

        ' AcI45C1p is already cached by the block above, so reading CF_AcI45C1p here is valid.
        ' When AcI45C1p is false this test is true whatever AcI45C2p is, so a window always gets
        ' at least one of the two helper groups.
        cacheValue_WindowPartIDValue = (winProps.CF_AcI45C2p OrElse Not winProps.CF_AcI45C1p)

        If (cacheValue_WindowPartIDValue) Then
            PartIDValue = GetWindowPartIDValue_Case10_R80329(AssemblyID, PartID, PartIDValue, oRule, winProps, wsProps, oAttributes)
        End If

        Return PartIDValue
    End Function 'GetWindowPartIDValue_Case10

    ''' <summary>
    ''' Appends "TCS" and "1", then one digit for each jamb condition that holds (4, 5, 6, 7 in that
    ''' order), then "M". The digit tests are independent of each other. If only IsExtJambE5P5
    ''' holds, rc gains "TCS15M". If none holds, rc gains "TCS1M". If two hold, both digits appear
    ''' in order.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case10_R80328(ByVal AssemblyID As Integer, ByVal PartID As Integer, rc As String, ByVal oRule As BOMRule, _
                            ByVal winProps As WindowInfo_WNPC10, _
                            ByVal wsProps As WindowSetInfo_WNPC10, _
                            ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim WindowPartIDValueResult As String = String.Empty
        Dim cacheValue_WindowPartIDValue As Boolean = True
        ' rc is passed ByVal, so appending to it changes only the local copy; the caller sees the
        ' change only through the return value.
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "TCS"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(50738, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        cacheValue_WindowPartIDValue = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "1"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(50724, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        ' Each jamb condition is cached on winProps with the same CFNotSet pattern as the caller,
        ' so calling this helper again for the same winProps does not re-evaluate it.
        If (winProps.CFNotSet_IsExtJambE4P5625) Then
            winProps.CF_IsExtJambE4P5625 = CustomCondition("IsExtJambE4P5625", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsExtJambE4P5625 = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_IsExtJambE4P5625
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "4"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(76968, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        If (winProps.CFNotSet_IsExtJambE5P5) Then
            winProps.CF_IsExtJambE5P5 = CustomCondition("IsExtJambE5P5", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsExtJambE5P5 = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_IsExtJambE5P5
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "5"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(76969, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        If (winProps.CFNotSet_IsExtJambE6P5625) Then
            winProps.CF_IsExtJambE6P5625 = CustomCondition("IsExtJambE6P5625", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsExtJambE6P5625 = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_IsExtJambE6P5625
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "6"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(76970, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        If (winProps.CFNotSet_IsExtJambE7P25) Then
            winProps.CF_IsExtJambE7P25 = CustomCondition("IsExtJambE7P25", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsExtJambE7P25 = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_IsExtJambE7P25
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "7"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(76971, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        ' "M" is appended unconditionally and always closes this helper's segment group, after any
        ' jamb digits.
        cacheValue_WindowPartIDValue = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "M"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(76966, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If

        Return rc
    End Function 'GetWindowPartIDValue_Case10_R80328
    ''' <summary>
    ''' Appends "ECT" then "110" unconditionally and logs each segment under its own rule number.
    ''' With a "V" frame and AcI45C1p false, the Case10 result ends in "VECT110".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case10_R80329(ByVal AssemblyID As Integer, ByVal PartID As Integer, rc As String, ByVal oRule As BOMRule, _
                            ByVal winProps As WindowInfo_WNPC10, _
                            ByVal wsProps As WindowSetInfo_WNPC10, _
                            ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim WindowPartIDValueResult As String = String.Empty
        Dim cacheValue_WindowPartIDValue As Boolean = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "ECT"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(50723, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)

            WindowPartIDValueResult = "110"
            rc = rc & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(80327, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If

        Return rc
    End Function 'GetWindowPartIDValue_Case10_R80329
    ''' <summary>
    ''' Builds "HA___" + either a weatherstrip colour code or a PVC colour code, then optional "C",
    ''' "CF" and "M", a fixed "WS", an optional "-", and optional closing "C" or "M". Which segments
    ''' appear depends on the custom conditions AcI439Cfx, AcI439Ccomp and AcI439Cmag and on the
    ''' weatherstrip answer.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case12(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oSource As AWindow = SourceWindow

        Dim oWall As MIREVELWrapping = Nothing

        Dim oapp As AGrilleApp = Nothing
        Dim PartIDValue As String = String.Empty
        oWall = oSource.ParentWrapping
        oapp = oSource.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oSource
        oRule.Wrapping = oWall
        oRule.GrilleApp = oapp
        Dim lookupResults As String = ""
        Dim WindowPartIDValueResult As String = String.Empty
        Dim winProps As New WindowInfo_WNPC12(oSource)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim cacheValue_WindowPartIDValue As Boolean = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "HA___"
            PartIDValue = WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(13545, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Evaluated, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        ' Rule 50147 applies to the weatherstrip lookup that runs when AcI439Cfx is false.
        oRule.SetMainProperties(50147, 0, 0, 12, 0, 0)

        If (winProps.CFNotSet_AcI439Cfx) Then
            winProps.CF_AcI439Cfx = CustomCondition("AcI439Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Cfx = False
        End If
        ' This and the next block test opposite values of AcI439Cfx, so exactly one colour lookup
        ' supplies the second segment.
        cacheValue_WindowPartIDValue = Not winProps.CF_AcI439Cfx
        If (cacheValue_WindowPartIDValue) Then

            oRule.SetLookupProperties(397, 462, "Frame WeatherStrip Color Code NEW")
            ' The weatherstrip colour answer comes from the QV2 variable, while the PVC branch
            ' below reads a QV4 colour answer; the two branches use different questions and
            ' tables.
            lookupResults = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_WeatherstripColorAnswer, RuleSections.BOM, "Frame", "Weatherstrip Color"))
            WindowPartIDValueResult = Me.DataAccess.LookupAttribute(lookupResults, String.Empty, String.Empty, "462")
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryLookupTableRule(50147, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Frame WeatherStrip Color Code NEW")
        End If
        oRule.SetMainProperties(50148, 0, 0, 12, 0, 0)

        ' The flag was cleared by the block above, so this check skips CustomCondition and only
        ' reads the cached value.
        If (winProps.CFNotSet_AcI439Cfx) Then
            winProps.CF_AcI439Cfx = CustomCondition("AcI439Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Cfx = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_AcI439Cfx
        If (cacheValue_WindowPartIDValue) Then

            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' Attribute "382" and table 335/382 are the same as the Case10 frame colour lookup,
            ' but the answer comes from the QV4 variable.
            lookupResults = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.BOM, "Color / Finish", "Frame Options Color"))
            WindowPartIDValueResult = Me.DataAccess.LookupAttribute(lookupResults, String.Empty, String.Empty, "382")
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryLookupTableRule(50148, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Frame PVC Color Code (EntranceDoor)")
        End If
        ' AcI439Ccomp is computed here at the latest, so every later reading of CF_AcI439Ccomp,
        ' including the ones inside the compound conditions below, sees its evaluated value.
        If (winProps.CFNotSet_AcI439Ccomp) Then
            winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Ccomp = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_AcI439Ccomp
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "C"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(50151, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        If (winProps.CFNotSet_AcI439Cfx) Then
            winProps.CF_AcI439Cfx = CustomCondition("AcI439Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Cfx = False
        End If
        cacheValue_WindowPartIDValue = winProps.CF_AcI439Cfx
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "CF"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(50152, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        If (winProps.CFNotSet_AcI439Ccomp) Then
            winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Ccomp = False
        End If
        ' AcI439Cmag is evaluated only when AcI439Ccomp is false. When Ccomp is true, cacheValue
        ' stays false and the "M" below is skipped without calling CustomCondition for Cmag.
        cacheValue_WindowPartIDValue = Not winProps.CF_AcI439Ccomp
        If (cacheValue_WindowPartIDValue) Then
            If (winProps.CFNotSet_AcI439Cmag) Then
                winProps.CF_AcI439Cmag = CustomCondition("AcI439Cmag", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI439Cmag = False
            End If
            cacheValue_WindowPartIDValue = winProps.CF_AcI439Cmag
        End If

        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "M"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(50153, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        ' "WS" is appended in every case, so it splits the segments chosen by condition into a
        ' group before it and a group after it.
        cacheValue_WindowPartIDValue = True
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "WS"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(80517, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        If (winProps.CFNotSet_AcI439Ccomp) Then
            winProps.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Ccomp = False
        End If
        ' "-" appears only with AcI439Ccomp, so the "C" or "M" that can follow it, which also
        ' requires Ccomp, always comes after a dash.
        cacheValue_WindowPartIDValue = winProps.CF_AcI439Ccomp
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "-"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(81815, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        oRule.SetMainProperties(55786, 0, 0, 12, 0, 0)

        If (winProps.CFNotSet_AcI439Cfx) Then
            winProps.CF_AcI439Cfx = CustomCondition("AcI439Cfx", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI439Cfx = False
        End If
        ' Appends a second "C" when both Cfx and Ccomp hold, or when the weatherstrip answer is
        ' "Double Action Compression Weatherstrip" with Ccomp but not Cfx. For example, with Cfx
        ' false, Ccomp true and that answer, the full result is "HA___" + weatherstrip code +
        ' "CWS-C".
        cacheValue_WindowPartIDValue = ((winProps.CF_AcI439Cfx AndAlso winProps.CF_AcI439Ccomp) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_WeatherstripAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip") AndAlso Not winProps.CF_AcI439Cfx AndAlso winProps.CF_AcI439Ccomp))

        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "C"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(55786, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        oRule.SetMainProperties(55787, 0, 0, 12, 0, 0)

        ' Needs Ccomp without Cfx, like the second branch above, but with the answer "Magnetic
        ' Weatherstrip". The two answers differ, so at most one of this "M" and that branch's "C"
        ' applies. With Cfx true, Ccomp false and Cmag true, nothing is appended here, and the
        ' result is "HA___" + PVC code + "CFMWS".
        cacheValue_WindowPartIDValue = ((CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_WeatherstripAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip") AndAlso Not winProps.CF_AcI439Cfx AndAlso winProps.CF_AcI439Ccomp)

        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "M"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(55787, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If

        Return PartIDValue
    End Function 'GetWindowPartIDValue_Case12
    ''' <summary>
    ''' Every segment is gated on AssemblyID = 14, so any other assembly returns an empty string and
    ''' writes no history entries. For assembly 14 the result is "HH___WDBWD1" followed by either
    ''' the jamb depth code or "4LP", depending on whether the sill type answer is "Low Profile
    ''' Sill".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case14(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oSource As AWindow = SourceWindow

        Dim oWall As MIREVELWrapping = Nothing

        Dim oapp As AGrilleApp = Nothing
        Dim PartIDValue As String = String.Empty
        oWall = oSource.ParentWrapping
        oapp = oSource.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oSource
        oRule.Wrapping = oWall
        oRule.GrilleApp = oapp
        Dim lookupResults As String = ""
        Dim WindowPartIDValueResult As String = String.Empty
        Dim winProps As New WindowInfo_WNPC14(oSource)

        Dim cacheValue_WindowPartIDValue As Boolean = (AssemblyID = 14)

        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "HH___"
            PartIDValue = WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(32767, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Evaluated, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        cacheValue_WindowPartIDValue = (AssemblyID = 14)
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "WDBWD"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(82599, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        cacheValue_WindowPartIDValue = (AssemblyID = 14)
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "1"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(32770, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If
        ' Unlike the other rule setups in this class, this call passes 14 as its second argument;
        ' the call below it for rule 88189 passes 0 again.
        oRule.SetMainProperties(88187, 14, 0, 14, 0, 0)

        ' AndAlso short-circuits, so the sill type variable is resolved only for assembly 14. It
        ' is resolved once for this test and again under rule 88189 for the opposite test below.
        cacheValue_WindowPartIDValue = ((AssemblyID = 14) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) <> "Low Profile Sill"))
        If (cacheValue_WindowPartIDValue) Then

            oRule.SetLookupProperties(255, 289, "Frame Jamb Depth Code")
            lookupResults = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BaseJambDepthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_BaseJambDepthAnswer, RuleSections.BOM, "Frame", "Base Jamb Depth"))
            ' The jamb depth lookup reads the QV3 base jamb depth answer, while Case7 uses the QV2
            ' answer with the same table and attribute "289".
            WindowPartIDValueResult = Me.DataAccess.LookupAttribute(lookupResults, String.Empty, String.Empty, "289")
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryLookupTableRule(88187, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, "Frame Jamb Depth Code")
        End If
        oRule.SetMainProperties(88189, 0, 0, 14, 0, 0)

        ' This is the opposite of the sill test above, so for assembly 14 exactly one of the jamb
        ' depth code and "4LP" is appended.
        cacheValue_WindowPartIDValue = ((AssemblyID = 14) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Low Profile Sill"))
        If (cacheValue_WindowPartIDValue) Then

            WindowPartIDValueResult = "4LP"
            PartIDValue = PartIDValue & WindowPartIDValueResult
            Me.AddHistoryLogEntryStandardValueRule(88189, PartIDValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.PartID, WindowPartIDValueResult)
        End If

        Return PartIDValue
    End Function 'GetWindowPartIDValue_Case14
End Class
