' Builds part-identifier strings for a window's bill of materials, with one private function per
' case; each takes the source window, an assembly ID and a part ID and returns the assembled
' string. Every function starts from a fixed prefix and then appends fixed codes, or values
' returned by DataAccess.LookupAttribute. Which pieces are added depends on the series ID or on
' custom conditions read from a per-case WindowInfo_WNPC clause object. After each assignment or
' append, a history entry is logged with the running value, an Override or Append action and the
' piece just added, so the log traces how the result was built step by step. Custom-condition
' results are cached on the clause through a CF_/CFNotSet_ flag pair, so CustomCondition runs at
' most once per condition per call.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Builds the identifier from a series-dependent prefix, a base-color part and a fixed suffix.
	''' For example, iSeriesID 18 gives "AA___" &amp; "W" &amp; "VIEA" = "AA___WVIEA", and iSeriesID
	''' 1 gives "AA___CVIEA". For iSeriesID 22, the result is "A___", then the looked-up color code,
	''' then "VIEA".
	''' </summary>
	Private Function GetWindowPartIDValue_Case194(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

		Dim myWindow As AWindow
		Dim myWrapping As MIREVELWrapping
		Dim myGrilleApp As AGrilleApp
		Dim myRule As BOMRule
		Dim CV1 As String
		Dim CompoundPart As String

		GetWindowPartIDValue_Case194 = String.Empty
		myWindow = SourceWindow
		myWrapping = Nothing
		myGrilleApp = Nothing

		' SourceWindow must not be Nothing, because its members are read here before any other
		' work is done.
		myWrapping = myWindow.ParentWrapping
		myGrilleApp = myWindow.Grilleapp
		' myRule carries the window, its wrapping and its grille app, and CSRuleVariableValue
		' receives it later, so these must be set before the first lookup.
		myRule = New BOMRule
		myRule.Window = myWindow
		myRule.Wrapping = myWrapping
		myRule.GrilleApp = myGrilleApp
		CompoundPart = String.Empty
		CV1 = ""

		' The clause object is built once from the window, and every branch below reads its
		' iSeriesID and its answer fields.
		Dim Case194Clause As New WindowInfo_WNPC194(myWindow)
		' This test and the next one are exact complements, so exactly one prefix is written.
		' Series 1 and 18 fall outside 21–24 and therefore always get "AA___".
		If Case194Clause.iSeriesID <> 21 _
			 AndAlso Case194Clause.iSeriesID <> 22 _
			 AndAlso Case194Clause.iSeriesID <> 23 _
			 AndAlso Case194Clause.iSeriesID <> 24 Then
			CompoundPart = "AA___"
			GetWindowPartIDValue_Case194 = CompoundPart
			' The function result is replaced here rather than appended to, so the entry is logged
			' as an Override, and the value logged is the whole string so far.
			AddHistoryLogEntryStandardValueRule(88700, GetWindowPartIDValue_Case194, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "AA___")
		End If
		If Case194Clause.iSeriesID = 21 _
			OrElse Case194Clause.iSeriesID = 22 _
			OrElse Case194Clause.iSeriesID = 23 _
			OrElse Case194Clause.iSeriesID = 24 Then
			CompoundPart = "A___"
			GetWindowPartIDValue_Case194 = CompoundPart
			AddHistoryLogEntryStandardValueRule(88701, GetWindowPartIDValue_Case194, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "A___")
		End If
		' The main properties are set before the lookup block, so the rule handed to
		' CSRuleVariableValue carries this step's settings.
		myRule.SetMainProperties(86116, 0, 0, 194, 0, 0)
		' Every series except 18 and 1 takes the lookup path, including 21–24. The next two blocks
		' cover 18 and 1, so exactly one of the three middle pieces is appended.
		If Case194Clause.iSeriesID <> 18 _
			AndAlso Case194Clause.iSeriesID <> 1 Then
			myRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			' The base-color answer is resolved through the configured rule, and the resulting
			' text becomes the key passed to DataAccess.LookupAttribute.
			CV1 = CSRuleVariableValue(myRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, Case194Clause.QV2_BaseColor_BaseColorAnswer, RuleSections.Secondary, "Base Color", "Base Color"))
			CompoundPart = DataAccess.LookupAttribute(CV1, "", "", "450")
			' Whatever LookupAttribute returns is appended as it is, so an empty result leaves
			' only the prefix before the suffix.
			GetWindowPartIDValue_Case194 = GetWindowPartIDValue_Case194 & CompoundPart
			' Lookup-derived pieces are logged with the lookup-table variant, which records the
			' lookup's description instead of a literal value.
			AddHistoryLogEntryLookupTableRule(86116, GetWindowPartIDValue_Case194, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "Slider PVC Base Color Code")
		End If
		If Case194Clause.iSeriesID = 18 Then
			CompoundPart = "W"
			GetWindowPartIDValue_Case194 = GetWindowPartIDValue_Case194 & CompoundPart
			AddHistoryLogEntryStandardValueRule(86118, GetWindowPartIDValue_Case194, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "W")
		End If
		If Case194Clause.iSeriesID = 1 Then
			CompoundPart = "C"
			GetWindowPartIDValue_Case194 = GetWindowPartIDValue_Case194 & CompoundPart
			AddHistoryLogEntryStandardValueRule(86124, GetWindowPartIDValue_Case194, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "C")
		End If
		' The suffix is unconditional, so every result from this function ends with "VIEA".
		If True Then
			CompoundPart = "VIEA"
			GetWindowPartIDValue_Case194 = GetWindowPartIDValue_Case194 & CompoundPart
			AddHistoryLogEntryStandardValueRule(70811, GetWindowPartIDValue_Case194, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "VIEA")
		End If
	End Function
	''' <summary>
	''' Follows the same steps as the case-194 function, with its own history numbers and main
	''' properties. Examples: iSeriesID 18 gives "AA___WVIEA", and iSeriesID 23 gives "A___" &amp;
	''' color code &amp; "VIEA".
	''' </summary>
	Private Function GetWindowPartIDValue_Case179(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

		Dim myWindow As AWindow
		Dim myWrapping As MIREVELWrapping
		Dim myGrilleApp As AGrilleApp
		Dim myRule As BOMRule
		Dim CV1 As String
		Dim CompoundPart As String

		GetWindowPartIDValue_Case179 = String.Empty
		myWindow = SourceWindow
		myWrapping = Nothing
		myGrilleApp = Nothing

		myWrapping = myWindow.ParentWrapping
		myGrilleApp = myWindow.Grilleapp
		myRule = New BOMRule
		myRule.Window = myWindow
		myRule.Wrapping = myWrapping
		myRule.GrilleApp = myGrilleApp
		CompoundPart = String.Empty
		CV1 = ""

		Dim Case179Clause As New WindowInfo_WNPC179(myWindow)
		If Case179Clause.iSeriesID <> 21 _
			 AndAlso Case179Clause.iSeriesID <> 22 _
			 AndAlso Case179Clause.iSeriesID <> 23 _
			 AndAlso Case179Clause.iSeriesID <> 24 Then
			CompoundPart = "AA___"
			GetWindowPartIDValue_Case179 = CompoundPart
			AddHistoryLogEntryStandardValueRule(88697, GetWindowPartIDValue_Case179, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "AA___")
		End If
		If Case179Clause.iSeriesID = 21 _
			OrElse Case179Clause.iSeriesID = 22 _
			OrElse Case179Clause.iSeriesID = 23 _
			OrElse Case179Clause.iSeriesID = 24 Then
			CompoundPart = "A___"
			GetWindowPartIDValue_Case179 = CompoundPart
			AddHistoryLogEntryStandardValueRule(88699, GetWindowPartIDValue_Case179, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "A___")
		End If
		myRule.SetMainProperties(86113, 0, 0, 179, 0, 0)
		If Case179Clause.iSeriesID <> 18 _
			AndAlso Case179Clause.iSeriesID <> 1 Then
			myRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			CV1 = CSRuleVariableValue(myRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, Case179Clause.QV2_BaseColor_BaseColorAnswer, RuleSections.Secondary, "Base Color", "Base Color"))
			CompoundPart = DataAccess.LookupAttribute(CV1, "", "", "450")
			GetWindowPartIDValue_Case179 = GetWindowPartIDValue_Case179 & CompoundPart
			AddHistoryLogEntryLookupTableRule(86113, GetWindowPartIDValue_Case179, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "Slider PVC Base Color Code")
		End If
		If Case179Clause.iSeriesID = 18 Then
			CompoundPart = "W"
			GetWindowPartIDValue_Case179 = GetWindowPartIDValue_Case179 & CompoundPart
			AddHistoryLogEntryStandardValueRule(86115, GetWindowPartIDValue_Case179, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "W")
		End If
		If Case179Clause.iSeriesID = 1 Then
			CompoundPart = "C"
			GetWindowPartIDValue_Case179 = GetWindowPartIDValue_Case179 & CompoundPart
			AddHistoryLogEntryStandardValueRule(86123, GetWindowPartIDValue_Case179, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "C")
		End If
		If True Then
			CompoundPart = "VIEA"
			GetWindowPartIDValue_Case179 = GetWindowPartIDValue_Case179 & CompoundPart
			AddHistoryLogEntryStandardValueRule(70815, GetWindowPartIDValue_Case179, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "VIEA")
		End If
    End Function
    ''' <summary>
    ''' Produces either "HA___WVICS" when the AcI711Cs condition holds, or "HA___" &amp; frame color
    ''' code &amp; "VICF" when it does not. The color code comes from the frame-options color answer
    ''' through lookup 382.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case278(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim myWindow As WeltaRia.AWindow
        Dim myWrapping As WeltaRia.MIREVELWrapping
        Dim myGrilleApp As WeltaRia.AGrilleApp
        Dim myRule As NonCS_BillOfMaterials.BOMRule
        Dim CV1 As String
        Dim CompoundPart As String

        GetWindowPartIDValue_Case278 = String.Empty
        myWindow = SourceWindow
        myWrapping = Nothing
        myGrilleApp = Nothing

        myWrapping = myWindow.ParentWrapping
        myGrilleApp = myWindow.Grilleapp
        myRule = New NonCS_BillOfMaterials.BOMRule
        myRule.Window = myWindow
        myRule.Wrapping = myWrapping
        myRule.GrilleApp = myGrilleApp
        CompoundPart = String.Empty
        CV1 = ""

        Dim Case278Clause As New WindowInfo_WNPC278(myWindow)
        ' The same argument object is wrapped for every CustomCondition call in this function.
        Dim CustomLookupArguments As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            CompoundPart = "HA___"
            GetWindowPartIDValue_Case278 = CompoundPart
            AddHistoryLogEntryStandardValueRule(51848, GetWindowPartIDValue_Case278, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "HA___")
        End If
        myRule.SetMainProperties(64524, 0, 0, 278, 0, 0)
        ' CustomCondition is evaluated only while the not-set flag is True. Clearing the flag
        ' right after caches the result on the clause, so the later guarded blocks reuse it
        ' instead of calling again.
        If Case278Clause.CFNotSet_AcI711Cs Then
            Case278Clause.CF_AcI711Cs = CustomCondition("AcI711Cs", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case278Clause.CFNotSet_AcI711Cs = False
        End If
        ' The frame color lookup runs only when the condition is False. Its counterpart at the
        ' "W"/"VICS" block runs only when it is True, so exactly one middle piece is appended.
        If Not Case278Clause.CF_AcI711Cs Then
            myRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            CV1 = CSRuleVariableValue(myRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Text, Case278Clause.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Secondary, "Color / Finish", "Frame Options Color"))
            CompoundPart = DataAccess.LookupAttribute(CV1, "", "", "382")
            GetWindowPartIDValue_Case278 = GetWindowPartIDValue_Case278 & CompoundPart
            AddHistoryLogEntryLookupTableRule(64524, GetWindowPartIDValue_Case278, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "Frame PVC Color Code (EntranceDoor)")
        End If
        ' The flag was cleared by the first evaluation, so this guard does not call
        ' CustomCondition again.
        If Case278Clause.CFNotSet_AcI711Cs Then
            Case278Clause.CF_AcI711Cs = CustomCondition("AcI711Cs", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case278Clause.CFNotSet_AcI711Cs = False
        End If
        ' Both "W" and "VICS" are appended under the same condition, and each append is logged
        ' separately with the running value.
        If Case278Clause.CF_AcI711Cs Then
            CompoundPart = "W"
            GetWindowPartIDValue_Case278 = GetWindowPartIDValue_Case278 & CompoundPart
            AddHistoryLogEntryStandardValueRule(64523, GetWindowPartIDValue_Case278, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "W")
            CompoundPart = "VICS"
            GetWindowPartIDValue_Case278 = GetWindowPartIDValue_Case278 & CompoundPart
            AddHistoryLogEntryStandardValueRule(61763, GetWindowPartIDValue_Case278, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "VICS")
        End If
        If Case278Clause.CFNotSet_AcI711Cs Then
            Case278Clause.CF_AcI711Cs = CustomCondition("AcI711Cs", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case278Clause.CFNotSet_AcI711Cs = False
        End If
        ' Because "VICF" uses the negated condition, the suffix always matches the middle piece
        ' chosen above: the lookup gets "VICF" and "W" gets "VICS".
        If Not Case278Clause.CF_AcI711Cs Then
            CompoundPart = "VICF"
            GetWindowPartIDValue_Case278 = GetWindowPartIDValue_Case278 & CompoundPart
            AddHistoryLogEntryStandardValueRule(61764, GetWindowPartIDValue_Case278, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "VICF")
        End If
    End Function
    ''' <summary>
    ''' Always returns "HA___WVTCP". No window data affects the result, though a history entry is
    ''' still logged for each piece.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case279(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim myWindow As WeltaRia.AWindow
        Dim myWrapping As WeltaRia.MIREVELWrapping
        Dim myGrilleApp As WeltaRia.AGrilleApp
        Dim myRule As NonCS_BillOfMaterials.BOMRule
        Dim CompoundPart As String

        GetWindowPartIDValue_Case279 = String.Empty
        myWindow = SourceWindow
        myWrapping = Nothing
        myGrilleApp = Nothing

        myWrapping = myWindow.ParentWrapping
        myGrilleApp = myWindow.Grilleapp
        myRule = New NonCS_BillOfMaterials.BOMRule
        myRule.Window = myWindow
        myRule.Wrapping = myWrapping
        myRule.GrilleApp = myGrilleApp
        CompoundPart = String.Empty

        If True Then
            CompoundPart = "HA___"
            GetWindowPartIDValue_Case279 = CompoundPart
            AddHistoryLogEntryStandardValueRule(53021, GetWindowPartIDValue_Case279, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "HA___")
            CompoundPart = "WVTCP"
            GetWindowPartIDValue_Case279 = GetWindowPartIDValue_Case279 & CompoundPart
            AddHistoryLogEntryStandardValueRule(53023, GetWindowPartIDValue_Case279, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "WVTCP")
        End If
    End Function
    ''' <summary>
    ''' Always returns "AA___WVTEJ", logging the prefix as an Override and the suffix as an Append.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case280(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim myWindow As WeltaRia.AWindow
        Dim myWrapping As WeltaRia.MIREVELWrapping
        Dim myGrilleApp As WeltaRia.AGrilleApp
        Dim myRule As NonCS_BillOfMaterials.BOMRule
        Dim CompoundPart As String

        GetWindowPartIDValue_Case280 = String.Empty
        myWindow = SourceWindow
        myWrapping = Nothing
        myGrilleApp = Nothing

        myWrapping = myWindow.ParentWrapping
        myGrilleApp = myWindow.Grilleapp
        myRule = New NonCS_BillOfMaterials.BOMRule
        myRule.Window = myWindow
        myRule.Wrapping = myWrapping
        myRule.GrilleApp = myGrilleApp
        CompoundPart = String.Empty

        If True Then
            CompoundPart = "AA___"
            GetWindowPartIDValue_Case280 = CompoundPart
            AddHistoryLogEntryStandardValueRule(53024, GetWindowPartIDValue_Case280, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "AA___")
            CompoundPart = "WVTEJ"
            GetWindowPartIDValue_Case280 = GetWindowPartIDValue_Case280 & CompoundPart
            AddHistoryLogEntryStandardValueRule(53026, GetWindowPartIDValue_Case280, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "WVTEJ")
        End If
    End Function
    ''' <summary>
    ''' Builds "HA___" followed by pieces chosen from three custom conditions and the weatherstrip
    ''' answer. For example, with AcI532Cwds and AcI439Ccomp both True the result is "HA___" &amp;
    ''' frame color &amp; "CF" &amp; "WS" &amp; "-" &amp; "C". With both False and AcI439Cmag True
    ''' it is "HA___" &amp; weatherstrip color &amp; "M" &amp; "WS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case326(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim myWindow As WeltaRia.AWindow
        Dim myWrapping As WeltaRia.MIREVELWrapping
        Dim myGrilleApp As WeltaRia.AGrilleApp
        Dim myRule As NonCS_BillOfMaterials.BOMRule
        Dim CV1 As String
        Dim CompoundPart As String
        Dim RuleApplies As Boolean

        GetWindowPartIDValue_Case326 = String.Empty
        myWindow = SourceWindow
        myWrapping = Nothing
        myGrilleApp = Nothing

        myWrapping = myWindow.ParentWrapping
        myGrilleApp = myWindow.Grilleapp
        myRule = New NonCS_BillOfMaterials.BOMRule
        myRule.Window = myWindow
        myRule.Wrapping = myWrapping
        myRule.GrilleApp = myGrilleApp
        CompoundPart = String.Empty
        CV1 = ""

        Dim Case326Clause As New WindowInfo_WNPC326(myWindow)
        Dim CustomLookupArguments As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            CompoundPart = "HA___"
            GetWindowPartIDValue_Case326 = CompoundPart
            AddHistoryLogEntryStandardValueRule(53615, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Override, BomHistoryTargets.Material, "HA___")
        End If
        ' The main properties are switched before each lookup block, so each CSRuleVariableValue
        ' call sees the settings for its own step.
        myRule.SetMainProperties(57628, 0, 0, 326, 0, 0)
        ' AcI532Cwds drives most branches below. It is evaluated here on first use and then read
        ' from the clause cache everywhere else.
        If Case326Clause.CFNotSet_AcI532Cwds Then
            Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case326Clause.CFNotSet_AcI532Cwds = False
        End If
        ' When AcI532Cwds is False, the color piece comes from the weatherstrip color answer
        ' through lookup 462. The next block covers True, so exactly one color lookup runs.
        If Not Case326Clause.CF_AcI532Cwds Then
            myRule.SetLookupProperties(397, 462, "Frame WeatherStrip Color Code NEW")
            CV1 = CSRuleVariableValue(myRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Text, Case326Clause.QV2_Frame_WeatherstripColorAnswer, RuleSections.Secondary, "Frame", "Weatherstrip Color"))
            CompoundPart = DataAccess.LookupAttribute(CV1, "", "", "462")
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryLookupTableRule(57628, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "Frame WeatherStrip Color Code NEW")
        End If
        myRule.SetMainProperties(57630, 0, 0, 326, 0, 0)
        If Case326Clause.CFNotSet_AcI532Cwds Then
            Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case326Clause.CFNotSet_AcI532Cwds = False
        End If
        ' When AcI532Cwds is True, the color instead comes from the QV4 frame-options color answer
        ' through lookup 382.
        If Case326Clause.CF_AcI532Cwds Then
            myRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            CV1 = CSRuleVariableValue(myRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Text, Case326Clause.QV4_ColorFinish_FrameOptionsColorAnswer, RuleSections.Secondary, "Color / Finish", "Frame Options Color"))
            CompoundPart = DataAccess.LookupAttribute(CV1, "", "", "382")
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryLookupTableRule(57630, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "Frame PVC Color Code (EntranceDoor)")
        End If
        If Case326Clause.CFNotSet_AcI439Ccomp Then
            Case326Clause.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case326Clause.CFNotSet_AcI439Ccomp = False
        End If
        ' RuleApplies is built up step by step as a short-circuit AND: here "C" needs AcI439Ccomp
        ' True and AcI532Cwds False.
        RuleApplies = Case326Clause.CF_AcI439Ccomp
        If RuleApplies Then
            If Case326Clause.CFNotSet_AcI532Cwds Then
                Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                Case326Clause.CFNotSet_AcI532Cwds = False
            End If
            RuleApplies = Not Case326Clause.CF_AcI532Cwds
        End If
        If RuleApplies Then
            CompoundPart = "C"
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryStandardValueRule(57634, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "C")
        End If
        If Case326Clause.CFNotSet_AcI532Cwds Then
            Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case326Clause.CFNotSet_AcI532Cwds = False
        End If
        ' "CF" is appended whenever AcI532Cwds is True, whatever the other conditions are.
        If Case326Clause.CF_AcI532Cwds Then
            CompoundPart = "CF"
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryStandardValueRule(57636, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "CF")
        End If
        If Case326Clause.CFNotSet_AcI439Ccomp Then
            Case326Clause.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case326Clause.CFNotSet_AcI439Ccomp = False
        End If
        ' The conditions are chained so that "M" needs AcI439Ccomp False, AcI439Cmag True and
        ' AcI532Cwds False. AcI439Cmag is evaluated only when AcI439Ccomp is False.
        RuleApplies = Not Case326Clause.CF_AcI439Ccomp
        If RuleApplies Then
            If Case326Clause.CFNotSet_AcI439Cmag Then
                Case326Clause.CF_AcI439Cmag = CustomCondition("AcI439Cmag", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                Case326Clause.CFNotSet_AcI439Cmag = False
            End If
            RuleApplies = Case326Clause.CF_AcI439Cmag
        End If
        If RuleApplies Then
            If Case326Clause.CFNotSet_AcI532Cwds Then
                Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                Case326Clause.CFNotSet_AcI532Cwds = False
            End If
            RuleApplies = Not Case326Clause.CF_AcI532Cwds
        End If
        If RuleApplies Then
            CompoundPart = "M"
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryStandardValueRule(57638, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "M")
        End If
        ' "WS" is always appended, so it separates the condition-driven pieces above from the "-"
        ' and the trailing pieces below.
        If True Then
            CompoundPart = "WS"
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryStandardValueRule(80526, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "WS")
        End If
        If Case326Clause.CFNotSet_AcI439Ccomp Then
            Case326Clause.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case326Clause.CFNotSet_AcI439Ccomp = False
        End If
        ' "-" is appended only when AcI439Ccomp is True, so it appears exactly when the trailing
        ' "C" or "M" below could apply.
        If Case326Clause.CF_AcI439Ccomp Then
            CompoundPart = "-"
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryStandardValueRule(81818, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "-")
        End If
        myRule.SetMainProperties(57642, 0, 0, 326, 0, 0)
        If Case326Clause.CFNotSet_AcI439Ccomp Then
            Case326Clause.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
            Case326Clause.CFNotSet_AcI439Ccomp = False
        End If
        ' The first test passes when AcI439Ccomp and AcI532Cwds are both True.
        RuleApplies = Case326Clause.CF_AcI439Ccomp
        If RuleApplies Then
            If Case326Clause.CFNotSet_AcI532Cwds Then
                Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                Case326Clause.CFNotSet_AcI532Cwds = False
            End If
            RuleApplies = Case326Clause.CF_AcI532Cwds
        End If
        ' Otherwise, "C" also applies when the weatherstrip answer is exactly "Double Action
        ' Compression Weatherstrip", AcI439Ccomp is True and AcI532Cwds is False. This is an exact
        ' string comparison against the resolved answer.
        If Not RuleApplies Then
            RuleApplies = CSRuleVariableValue(myRule, New RuleVariable("QV5_Frame_WeatherstripAnswer", RuleVariableTypes.Text, Case326Clause.QV5_Frame_WeatherstripAnswer, RuleSections.Primary, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If RuleApplies Then
                If Case326Clause.CFNotSet_AcI439Ccomp Then
                    Case326Clause.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                    Case326Clause.CFNotSet_AcI439Ccomp = False
                End If
                RuleApplies = Case326Clause.CF_AcI439Ccomp
            End If
            If RuleApplies Then
                If Case326Clause.CFNotSet_AcI532Cwds Then
                    Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                    Case326Clause.CFNotSet_AcI532Cwds = False
                End If
                RuleApplies = Not Case326Clause.CF_AcI532Cwds
            End If
        End If
        ' Worked case: AcI439Ccomp True, AcI532Cwds False and the compression answer give "HA___"
        ' & weatherstrip color & "C" & "WS" & "-" & "C".
        If RuleApplies Then
            CompoundPart = "C"
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryStandardValueRule(57642, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "C")
        End If
        myRule.SetMainProperties(57644, 0, 0, 326, 0, 0)
        ' The trailing "M" needs the answer "Magnetic Weatherstrip", AcI439Ccomp True and
        ' AcI532Cwds False. Because each answer text is tested against only one literal, at most
        ' one of the trailing "C" and "M" is added in that state.
        RuleApplies = CSRuleVariableValue(myRule, New RuleVariable("QV5_Frame_WeatherstripAnswer", RuleVariableTypes.Text, Case326Clause.QV5_Frame_WeatherstripAnswer, RuleSections.Primary, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
        If RuleApplies Then
            If Case326Clause.CFNotSet_AcI439Ccomp Then
                Case326Clause.CF_AcI439Ccomp = CustomCondition("AcI439Ccomp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                Case326Clause.CFNotSet_AcI439Ccomp = False
            End If
            RuleApplies = Case326Clause.CF_AcI439Ccomp
        End If
        If RuleApplies Then
            If Case326Clause.CFNotSet_AcI532Cwds Then
                Case326Clause.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(CustomLookupArguments))
                Case326Clause.CFNotSet_AcI532Cwds = False
            End If
            RuleApplies = Not Case326Clause.CF_AcI532Cwds
        End If
        ' Worked case: AcI439Ccomp True, AcI532Cwds False and "Magnetic Weatherstrip" give "HA___"
        ' & weatherstrip color & "C" & "WS" & "-" & "M".
        If RuleApplies Then
            CompoundPart = "M"
            GetWindowPartIDValue_Case326 = GetWindowPartIDValue_Case326 & CompoundPart
            AddHistoryLogEntryStandardValueRule(57644, GetWindowPartIDValue_Case326, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Material, "M")
        End If
    End Function
End Class
