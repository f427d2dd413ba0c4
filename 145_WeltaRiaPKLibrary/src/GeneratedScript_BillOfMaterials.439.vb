' Builds part code strings for a bill of materials, one private function per case number, each
' taking a window and returning the code for the given assembly and part. Every function wraps the
' window, its parent wrapping and its grille application in a fresh BOMRule, and builds a
' case-specific WindowInfo from the window. It then joins literal fragments with lookup results
' drawn from answers on that WindowInfo. Before an answer is read, the rule is given the current
' step id and case number through SetMainProperties, and lookup steps also call
' SetLookupProperties first. Each fragment is recorded with a history entry, Add when the code is
' replaced and Append when text is added. Cases 380 and 381 branch on the window's series id and
' hand the work to helper functions that take and return the partial code.
Imports WeltaRia.PKLibrary.VSAUtilities
Imports WeltaRia.PKLibrary.InitData
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "CustomCode(Do Not Modify or remove this code block)"
#End Region
#Region "All Private/Public Methods Types and Fields(Do Not Modify Regions)"
#Region "Private Class Types Definition(ModificationAllowed)"
#End Region
#Region "Declared Variables(ModificationAllowed)"
#End Region
#Region "Public Class Methods(Modification Allowed)"
#End Region
#Region "Class Type Collection(ModificationAllowed)"
#End Region
#Region "Methods(ModificationAllowed)"
#Region "Private Methods  - Can be overriden or overloaded (Modification Allowed)"
    ''' <summary>
    ''' Produces "HA___" plus a weatherstrip color lookup plus "POLYFLEX-1C". The condition is fixed
    ''' to True, so all three fragments are always added: a lookup result of "AB" would give
    ''' "HA___ABPOLYFLEX-1C". Cases 388 and 389 follow the same steps with their own ids and
    ''' WindowInfo type.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case385(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' One rule object per call carries the window context. Later steps re-tag this same object
        ' with SetMainProperties instead of creating new ones.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        ' Accumulates the code. If no branch fires it stays empty, and that empty string is what
        ' the function returns.
        Dim ruleCodeValue As String = String.Empty

        Dim base_returnVariableValue As String = ""
        Dim base_variableValue As String = String.Empty
        Dim base_conditionValue As Boolean

        ' The answers used by the lookups are read through this case-specific wrapper built from
        ' the window.
        Dim windowInfo As WindowInfo_WNPC385 = New WindowInfo_WNPC385(oWindow)

        ' Fixed True, so the block below always runs. It keeps the same If shape as the
        ' conditional steps in other cases.
        base_conditionValue = True
        If (base_conditionValue) Then
            base_variableValue = "HA___"
            ruleCodeValue = base_variableValue
            ' Logged as Add because the code was just set rather than extended. The entry receives
            ' the code as it stands after this step.
            AddHistoryLogEntryStandardValueRule(62426, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "HA___")
            ' The rule is tagged with this step's id, the same id logged after the lookup, and
            ' with case number 385. This happens before the answer is read, because oRule is
            ' handed to CSRuleVariableValue in whatever state it is in.
            oRule.SetMainProperties(62427, 0, 0, 385, 0, 0)
            oRule.SetLookupProperties(334, 381, "Frame WeatherStrip Color Code")
            ' Resolves the weatherstrip color answer through the configured rule. The returned
            ' text is the key for the table lookup that follows.
            base_returnVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Frame_WeatherstripColorAnswer, RuleSections.Specification, "Frame", "Weatherstrip Color"))
            ' The "381" passed here matches the second argument given to SetLookupProperties just
            ' above, and the looked-up text becomes the middle of the code.
            base_variableValue = DataAccess.LookupAttribute(base_returnVariableValue, String.Empty, String.Empty, "381")
            ruleCodeValue += base_variableValue
            ' Append entries record the full code so far, so the history shows every intermediate
            ' value rather than just the fragment.
            AddHistoryLogEntryLookupTableRule(62427, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "Frame WeatherStrip Color Code")
            ' Fixed suffix that ends every case 385 code after the color part.
            base_variableValue = "POLYFLEX-1C"
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryStandardValueRule(62428, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "POLYFLEX-1C")
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
    ''' <summary>
    ''' Same steps as case 385, with step ids 62438 to 62440 and case number 389. The lookup table
    ''' "381" and both literals are unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case389(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim ruleCodeValue As String = String.Empty

        Dim base_returnVariableValue As String = ""
        Dim base_variableValue As String = String.Empty
        Dim base_conditionValue As Boolean

        ' Built from the case 389 window info. Only this type differs from the neighbouring cases.
        Dim windowInfo As WindowInfo_WNPC389 = New WindowInfo_WNPC389(oWindow)

        base_conditionValue = True
        If (base_conditionValue) Then
            base_variableValue = "HA___"
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(62438, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "HA___")
            ' Tags the rule with case 389 before the lookup, so the color answer is resolved under
            ' this case and step id 62439.
            oRule.SetMainProperties(62439, 0, 0, 389, 0, 0)
            oRule.SetLookupProperties(334, 381, "Frame WeatherStrip Color Code")
            base_returnVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Frame_WeatherstripColorAnswer, RuleSections.Specification, "Frame", "Weatherstrip Color"))
            base_variableValue = DataAccess.LookupAttribute(base_returnVariableValue, String.Empty, String.Empty, "381")
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryLookupTableRule(62439, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "Frame WeatherStrip Color Code")
            base_variableValue = "POLYFLEX-1C"
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryStandardValueRule(62440, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "POLYFLEX-1C")
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
    ''' <summary>
    ''' Same structure as cases 385 and 389, with step ids 62435 to 62437 and case number 388.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case388(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim ruleCodeValue As String = String.Empty

        Dim base_returnVariableValue As String = ""
        Dim base_variableValue As String = String.Empty
        Dim base_conditionValue As Boolean

        Dim windowInfo As WindowInfo_WNPC388 = New WindowInfo_WNPC388(oWindow)

        base_conditionValue = True
        If (base_conditionValue) Then
            base_variableValue = "HA___"
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(62435, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "HA___")
            ' Tags the rule for case 388 and step 62436 before the weatherstrip answer is
            ' resolved.
            oRule.SetMainProperties(62436, 0, 0, 388, 0, 0)
            oRule.SetLookupProperties(334, 381, "Frame WeatherStrip Color Code")
            base_returnVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Frame_WeatherstripColorAnswer, RuleSections.Specification, "Frame", "Weatherstrip Color"))
            base_variableValue = DataAccess.LookupAttribute(base_returnVariableValue, String.Empty, String.Empty, "381")
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryLookupTableRule(62436, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "Frame WeatherStrip Color Code")
            base_variableValue = "POLYFLEX-1C"
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryStandardValueRule(62437, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "POLYFLEX-1C")
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
    ''' <summary>
    ''' Builds "AA___" plus a frame options color looked up in table "382", plus "VBMC", then
    ''' appends "-1.5" or "-2" according to the mulling construction method. For example, a lookup
    ''' result of "C" with "Double-Jamb Continuous" gives "AA___CVBMC-1.5", and any other method
    ''' gives "AA___CVBMC-2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case375(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim ruleCodeValue As String = String.Empty

        Dim base_returnVariableValue As String = ""
        Dim base_variableValue As String = String.Empty
        Dim base_conditionValue As Boolean

        Dim windowInfo As WindowInfo_WNPC375 = New WindowInfo_WNPC375(oWindow)

        base_conditionValue = True
        If (base_conditionValue) Then
            base_variableValue = "AA___"
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(61261, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "AA___")
            ' Tags the rule as step 61262 for the color lookup. The later condition steps re-tag
            ' the same object.
            oRule.SetMainProperties(61262, 0, 0, 375, 0, 0)
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            base_returnVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, windowInfo.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Specification, "Color / Finish", "Frame Options Color"))
            base_variableValue = DataAccess.LookupAttribute(base_returnVariableValue, String.Empty, String.Empty, "382")
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryLookupTableRule(61262, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "Frame PVC Color Code (EntranceDoor)")
            ' Fixed values are not resolved through the rule, so the rule is not re-tagged before
            ' this literal is appended.
            base_variableValue = "VBMC"
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryStandardValueRule(85457, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "VBMC")
        End If
        ' Tagged outside any If, so the condition below reads the mulling answer under id 75483.
        ' That is also the id logged if the branch fires.
        oRule.SetMainProperties(75483, 0, 0, 375, 0, 0)
        ' Read in the Condition section rather than Specification, and compared against the exact
        ' text "Double-Jamb Continuous".
        base_conditionValue = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, windowInfo.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous")
        If (base_conditionValue) Then
            base_variableValue = "-1.5"
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryStandardValueRule(75483, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "-1.5")
        End If
        oRule.SetMainProperties(75484, 0, 0, 375, 0, 0)
        ' The opposite test on the same answer, read again under id 75484. With a stable answer,
        ' exactly one of "-1.5" and "-2" is appended.
        base_conditionValue = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, windowInfo.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) <> "Double-Jamb Continuous")
        If (base_conditionValue) Then
            base_variableValue = "-2"
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryStandardValueRule(75484, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "-2")
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
    ''' <summary>
    ''' Starts from "AH__APSST" and may append "-2" or replace the whole code, depending on the
    ''' series and sill answers. Series 21, 22 and 23 give "AH__APSST-2". Series 19 with "Aluminum
    ''' Sill" and "No Sill Extension" gives "BH__APBTH", and series 24 with the same answers gives
    ''' "BH__APBTH-3". Any other window keeps "AH__APSST".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case376(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim ruleCodeValue As String = String.Empty

        Dim base_variableValue As String = String.Empty
        Dim base_conditionValue As Boolean

        Dim windowInfo As WindowInfo_WNPC376 = New WindowInfo_WNPC376(oWindow)

        base_conditionValue = True
        If (base_conditionValue) Then
            base_variableValue = "AH__APSST"
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(61374, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "AH__APSST")
        End If
        ' Series 24 is not in this list, so a series 24 window never receives the "-2" suffix.
        base_conditionValue = (windowInfo.iSeriesID = 21)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 22)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 23)
        If (base_conditionValue) Then
            base_variableValue = "-2"
            ruleCodeValue += base_variableValue
            AddHistoryLogEntryStandardValueRule(88990, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "-2")
        End If
        oRule.SetMainProperties(73426, 0, 0, 376, 0, 0)
        ' AndAlso short-circuits, so the sill answers are only read for series 19. Both must match
        ' their exact texts.
        base_conditionValue = (windowInfo.iSeriesID = 19) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Aluminum Sill")
        base_conditionValue = base_conditionValue AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Frame_AnodizedSillExtensionAnswer, RuleSections.Condition, "Frame", "Anodized Sill Extension")) = "No Sill Extension")
        If (base_conditionValue) Then
            base_variableValue = "BH__APBTH"
            ' Plain assignment, not +=, so the earlier "AH__APSST" code is discarded. That is why
            ' the history action here is Add.
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(73426, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "BH__APBTH")
        End If
        oRule.SetMainProperties(88989, 0, 0, 376, 0, 0)
        ' Series 24 counterpart of the block above. A window has a single series id, so at most
        ' one of the two replacements applies.
        base_conditionValue = (windowInfo.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, windowInfo.QV2_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "Aluminum Sill")
        base_conditionValue = base_conditionValue AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Answer, windowInfo.QV3_Frame_AnodizedSillExtensionAnswer, RuleSections.Condition, "Frame", "Anodized Sill Extension")) = "No Sill Extension")
        If (base_conditionValue) Then
            base_variableValue = "BH__APBTH-3"
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(88989, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "BH__APBTH-3")
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
    ''' <summary>
    ''' Returns "RH__ACPNP" unless the series is 21 to 24, in which case the code becomes
    ''' "AH__ACPNP". Both outcomes are logged as Add.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case377(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim ruleCodeValue As String = String.Empty

        Dim base_variableValue As String = String.Empty
        Dim base_conditionValue As Boolean

        Dim windowInfo As WindowInfo_WNPC377 = New WindowInfo_WNPC377(oWindow)

        base_conditionValue = True
        If (base_conditionValue) Then
            base_variableValue = "RH__ACPNP"
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(61426, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "RH__ACPNP")
        End If
        base_conditionValue = (windowInfo.iSeriesID = 21)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 22)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 23)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 24)
        If (base_conditionValue) Then
            ' Assigns rather than appends, so the "RH__ACPNP" value never survives for series 21
            ' to 24.
            base_variableValue = "AH__ACPNP"
            ruleCodeValue = base_variableValue
            AddHistoryLogEntryStandardValueRule(88988, ruleCodeValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "AH__ACPNP")
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
    ''' <summary>
    ''' Only windows in series 2, 4, 5, 6, 19, 21, 22, 23 or 24 get a code, built by the R66334
    ''' helper. Any other series returns an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case380(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim ruleCodeValue As String = String.Empty

        Dim base_conditionValue As Boolean

        Dim windowInfo As WindowInfo_WNPC380 = New WindowInfo_WNPC380(oWindow)

        base_conditionValue = (windowInfo.iSeriesID = 5)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 6)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 4)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 2)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 19)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 21)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 22)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 23)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 24)
        If (base_conditionValue) Then
            ' The still-empty code is passed by value, so the helper's result must be assigned
            ' back here to take effect.
            ruleCodeValue = GetWindowPartIDValue_Case380_R66334(AssemblyID, PartID, ruleCodeValue, oRule, windowInfo)
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
    ''' <summary>
    ''' Sets a prefix from the series, then appends a base color lookup and "AFPS". The two series
    ''' lists below do not overlap, and together they equal the caller's gate, so from there exactly
    ''' one prefix applies. With a lookup result of "W", series 5 gives "SH__WAFPS" and series 2
    ''' gives "BH__WAFPS". For any other series, rc keeps its incoming value before the appends.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case380_R66334(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC380) As String
        Dim base_returnVariableValue As String = ""
        Dim base_variableValue As String = String.Empty
        Dim base_conditionValue As Boolean

        base_conditionValue = (winProps.iSeriesID = 5)
        base_conditionValue = base_conditionValue OrElse (winProps.iSeriesID = 6)
        base_conditionValue = base_conditionValue OrElse (winProps.iSeriesID = 4)
        base_conditionValue = base_conditionValue OrElse (winProps.iSeriesID = 21)
        base_conditionValue = base_conditionValue OrElse (winProps.iSeriesID = 22)
        If (base_conditionValue) Then
            base_variableValue = "SH__"
            ' Replaces rc rather than appending to it, so whatever text the caller passed in is
            ' dropped.
            rc = base_variableValue
            AddHistoryLogEntryStandardValueRule(61440, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "SH__")
        End If
        base_conditionValue = (winProps.iSeriesID = 2)
        base_conditionValue = base_conditionValue OrElse (winProps.iSeriesID = 19)
        base_conditionValue = base_conditionValue OrElse (winProps.iSeriesID = 23)
        base_conditionValue = base_conditionValue OrElse (winProps.iSeriesID = 24)
        If (base_conditionValue) Then
            base_variableValue = "BH__"
            rc = base_variableValue
            AddHistoryLogEntryStandardValueRule(69817, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RulePart, "BH__")
        End If
        ' Tagged once before the lookup. The fixed "AFPS" step is logged under its own id without
        ' re-tagging the rule.
        oRule.SetMainProperties(61441, 0, 0, 380, 0, 0)
        base_conditionValue = True
        If (base_conditionValue) Then
            ' The "450" later passed to LookupAttribute matches the second argument here, as in
            ' the other lookup steps.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            base_returnVariableValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Specification, "Base Color", "Base Color"))
            base_variableValue = DataAccess.LookupAttribute(base_returnVariableValue, String.Empty, String.Empty, "450")
            rc += base_variableValue
            AddHistoryLogEntryLookupTableRule(61441, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "Slider PVC Base Color Code")
            base_variableValue = "AFPS"
            rc += base_variableValue
            AddHistoryLogEntryStandardValueRule(61442, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.RulePart, "AFPS")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Routes to one of three helpers by series: series 1 goes to R67013, series 21 to 24 go to
    ''' R88460, and every other series goes to R67011. The three tests cover every series id without
    ''' overlap, so exactly one helper runs, starting from an empty code.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case381(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapper As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapper = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim ruleCodeValue As String = String.Empty

        Dim base_conditionValue As Boolean

        Dim windowInfo As WindowInfo_WNPC381 = New WindowInfo_WNPC381(oWindow)

        ' Excludes series 1 and 21 through 24, which are handled by the two branches below.
        base_conditionValue = (windowInfo.iSeriesID <> 1)
        base_conditionValue = base_conditionValue AndAlso (windowInfo.iSeriesID <> 21)
        base_conditionValue = base_conditionValue AndAlso (windowInfo.iSeriesID <> 22)
        base_conditionValue = base_conditionValue AndAlso (windowInfo.iSeriesID <> 23)
        base_conditionValue = base_conditionValue AndAlso (windowInfo.iSeriesID <> 24)
        If (base_conditionValue) Then
            ' Each helper receives the empty code and the shared rule object, and its return value
            ' replaces the code.
            ruleCodeValue = GetWindowPartIDValue_Case381_R67011(AssemblyID, PartID, ruleCodeValue, oRule, windowInfo)
        End If
        base_conditionValue = (windowInfo.iSeriesID = 1)
        If (base_conditionValue) Then
            ruleCodeValue = GetWindowPartIDValue_Case381_R67013(AssemblyID, PartID, ruleCodeValue, oRule, windowInfo)
        End If
        base_conditionValue = (windowInfo.iSeriesID = 21)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 22)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 23)
        base_conditionValue = base_conditionValue OrElse (windowInfo.iSeriesID = 24)
        If (base_conditionValue) Then
            ruleCodeValue = GetWindowPartIDValue_Case381_R88460(AssemblyID, PartID, ruleCodeValue, oRule, windowInfo)
        End If
        ' Collecting the Rule code
        Return ruleCodeValue
    End Function
#End Region
#End Region
#End Region
End Class
