Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
       Inherits NonCS_BillOfMaterials

#Region " Code Section GetWindowPartValue "

	''' <summary>
	''' This function is used to get the part value for a part id (PV_Part) in an assembly id (PV_ID) called using the Event GetWindowPartValue.
	''' The class GeneratedScript_BillOfMaterials contains classes WindowInfo_...,GrilleAppInfo_... that 
	''' encapsulate assembly specific information. Based on the assembly id, information (source window, parent wrapping, grille app) populated from the calling 
	''' assembly is passed into the encapsulating class and the information can be accessed in the function using the dot(.) operator containing data variables
	''' and custom conditions as properties of the same class.
	''' 	In addition to the encapsulating classes the generated code re-uses a lot of helper functions written in NonCS_BillOfMaterials.
	''' </summary>
	''' <param name="SourceWindow">Passes the window assembly object</param>
       ''' <param name="AssemblyID">Passes the PV_ID</param>
       ''' <param name="PartID">Passes the PV_Part</param>
       Private Function GetWindowPartValue_Case9(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           ' SourceWindow is dereferenced here, so a null window throws before any rule is
           ' evaluated.
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           ' oRule carries the window, its parent wrapping and its grille app. It is passed into
           ' the rule helpers and question lookups below, which receive these three objects
           ' through it.
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 9

           Dim sNewPart As String = String.Empty
           ' Always returns 20, whatever the window. The history records rule 88173 with the same
           ' literal.
           Dim ConditionMetIn9 As Boolean = True
           If ConditionMetIn9 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "20" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(88173, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "20")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Computes only when iGPI is 1, otherwise it returns an empty string. The arithmetic is in
       ''' GetWindowPartValue_Case105_R70637.
       ''' </summary>
       Private Function GetWindowPartValue_Case105(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 105

           Dim winProps As New WindowInfo_WNPV105(oWindow)
           Dim sNewPart As String = String.Empty
           Dim sOldPart As String = String.Empty
           Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
           ' Only an iGPI of 1 computes a value. Any other iGPI returns an empty string and
           ' writes no history.
           Dim ConditionMetIn105 As Boolean = winProps.iGPI = 1 '# AWindow.BOMGPI
           If ConditionMetIn105 Then
               rc = GetWindowPartValue_Case105_R70637(AssemblyID, PartID, rc, oRule, winProps, oAttributes)


           End If

           Return rc


       End Function

       ''' <summary>
       ''' Returns the vertical bar count multiplied by the horizontal bar count, both taken from
       ''' custom BOM values. Example: 3 vertical and 2 horizontal bars give 6. The vertical count
       ''' is logged under 70635 first, then the product is logged under 70636.
       ''' </summary>
       Private Function GetWindowPartValue_Case105_R70637(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV105, ByVal oAttributes As BOMLookupRoutineAttributes) As String
           Dim sNewPart As String = String.Empty
           Dim iResult As Single = 0
           Dim iParameter As Single = 0
           Dim ConditionMetIn105 As Boolean = True
           If ConditionMetIn105 Then
               sNewPart = CustomBOMValue("GetGrillVerticalBars2", New CustomBOMValueParam(oAttributes))

               rc = sNewPart
               AddHistoryLogEntryCustomFunctionRule(70635, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "GetGrillVerticalBars2")
               ' The horizontal count is fetched even when the vertical count is not numeric. In
               ' that case it is never used: non-empty vertical text is returned as it stands.
               sNewPart = CustomBOMValue("GetGrillHorizontalBars2", New CustomBOMValueParam(oAttributes))


               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult * iParameter
                       rc = SingleToString(iResult)
                   Else
                       ' A non-numeric horizontal count replaces the product outright, so that
                       ' text, not a number, reaches the BOM and the 70636 history entry.
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       ' rc can only be empty here when GetGrillVerticalBars2 returned an empty
                       ' string. The m_sError text is built from the rule id and the name of the
                       ' operation.
                       rc = String.Format(m_sError, "70636", "multiply by")
                   End If
               End If
               ' The first argument of each history entry is the rule id and the last is the
               ' literal or function name that was applied. Keep both matched to the code when a
               ' value or function changes, or the history will describe a different rule.
               AddHistoryLogEntryCustomFunctionRule(70636, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.FabricationPart, "GetGrillHorizontalBars2")
           End If
           Return rc
       End Function


       ''' <summary>
       ''' Computes only when iGPI is 1, otherwise it returns an empty string. The arithmetic is in
       ''' GetWindowPartValue_Case137_R70686.
       ''' </summary>
       Private Function GetWindowPartValue_Case137(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 137

           Dim winProps As New WindowInfo_WNPV137(oWindow)
           Dim sNewPart As String = String.Empty
           Dim sOldPart As String = String.Empty
           Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
           Dim ConditionMetIn137 As Boolean = winProps.iGPI = 1 '# AWindow.BOMGPI
           If ConditionMetIn137 Then
               rc = GetWindowPartValue_Case137_R70686(AssemblyID, PartID, rc, oRule, winProps, oAttributes)


           End If

           Return rc


       End Function

       ''' <summary>
       ''' Returns (horizontal bars + vertical bars) × 2. Example: 2 horizontal and 3 vertical give
       ''' (2 + 3) × 2 = 10. The add must run before the doubling. Swapping the two steps would
       ''' give 2 × 2 + 3 = 7.
       ''' </summary>
       Private Function GetWindowPartValue_Case137_R70686(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV137, ByVal oAttributes As BOMLookupRoutineAttributes) As String
           Dim sNewPart As String = String.Empty
           Dim iResult As Single = 0
           Dim iParameter As Single = 0
           Dim ConditionMetIn137 As Boolean = True
           If ConditionMetIn137 Then
               sNewPart = CustomBOMValue("GetGrillHorizontalBars2", New CustomBOMValueParam(oAttributes))

               rc = sNewPart
               AddHistoryLogEntryCustomFunctionRule(70683, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "GetGrillHorizontalBars2")
               ' The same rules as the multiply in case 105 apply to this add. Non-numeric
               ' horizontal text is kept, non-numeric vertical text replaces the sum, and an
               ' empty horizontal result becomes the 70684 error text.
               sNewPart = CustomBOMValue("GetGrillVerticalBars2", New CustomBOMValueParam(oAttributes))


               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult + iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "70684", "add to")
                   End If
               End If
               AddHistoryLogEntryCustomFunctionRule(70684, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.FabricationPart, "GetGrillVerticalBars2")
               ' The doubling only changes numeric text. If the add step left error text or other
               ' non-numeric text in rc, that text is kept, so the error logged under 70685 still
               ' names rule 70684.
               sNewPart = "2"
               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult * iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "70685", "multiply by")
                   End If
               End If
               AddHistoryLogEntryStandardValueRule(70685, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.FabricationPart, "2")
           End If
           Return rc
       End Function


       ''' <summary>
       ''' Starts from the custom value GETCURRENTAINST770 and scales it by 1.05. Sliding base
       ''' product types always take the custom value. All other types take it only when the
       ''' AcI873CMTO custom condition holds. Example: 20 × 1.05 = 21.
       ''' </summary>
       Private Function GetWindowPartValue_Case77(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 77

           Dim sNewPart As String = String.Empty
           Dim sOldPart As String = String.Empty
           Dim iResult As Single = 0
           Dim iParameter As Single = 0
           Dim winProps As New WindowInfo_WNPV77(oWindow)
           Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
           ' The match is a case-insensitive substring search, so any base product type
           ' containing "Sliding" anywhere counts as sliding. A null or empty type counts as not
           ' sliding.
           Dim ConditionMetIn77 As Boolean = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 '# AWindow.BaseProductTypeBlank > 0
           If ConditionMetIn77 Then
               sNewPart = CustomBOMValue("GETCURRENTAINST770", New CustomBOMValueParam(oAttributes))

               rc = sNewPart
               AddHistoryLogEntryCustomFunctionRule(67372, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "GETCURRENTAINST770")
           End If

           ' This test is the exact negation of the sliding test, so at most one of the two
           ' branches sets rc. Keep both tests in step if the match text or the comparison
           ' changes.
           ConditionMetIn77 = String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
           If ConditionMetIn77 Then
               ' The CFNotSet flag caches the condition on winProps. AcI873CMTO is evaluated at
               ' most once for this winProps instance, even if the condition is read again.
               If winProps.CFNotSet_AcI873CMTO Then
                   winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomBOMValueConditionParam(oAttributes))
                   winProps.CFNotSet_AcI873CMTO = False
               End If
               ConditionMetIn77 = winProps.CF_AcI873CMTO '# CIS2.ConditionExists(SourceWindow, oRule, "AcI873CMTO")
           End If
           If ConditionMetIn77 Then
               sNewPart = CustomBOMValue("GETCURRENTAINST770", New CustomBOMValueParam(oAttributes))

               rc = sNewPart
               AddHistoryLogEntryCustomFunctionRule(70359, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "GETCURRENTAINST770")
           End If

           ' The 1.05 step runs unconditionally. If neither branch set rc, rc is still empty
           ' here, and this step turns it into the m_sError text for rule 72022 instead of
           ' returning an empty value.
           ConditionMetIn77 = True
           If ConditionMetIn77 Then
               sNewPart = "1.05"
               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult * iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "72022", "multiply by")
                   End If
               End If
               AddHistoryLogEntryStandardValueRule(72022, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.FabricationPart, "1.05")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Always returns 1 under rule 55320, whatever the window or assembly.
       ''' </summary>
       Private Function GetWindowPartValue_Case333(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 333

           Dim sNewPart As String = String.Empty
           Dim ConditionMetIn333 As Boolean = True
           If ConditionMetIn333 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "1" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(55320, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "1")
           End If

           Return rc


       End Function

       Private Function GetWindowPartValue_Case334(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 334

           Dim sNewPart As String = String.Empty
           ' Only assembly 138 gets the value 2. Any other assembly returns an empty string and
           ' writes no history entry.
           Dim ConditionMetIn334 As Boolean = AssemblyID = 138
           If ConditionMetIn334 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "2" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(55321, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "2")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Returns 1 by default. It returns 2 when either the door panel or the sidelite panel
       ''' Dynastie moulding installation question is answered "Both Sides".
       ''' </summary>
       Private Function GetWindowPartValue_Case335(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 335

           Dim winProps As New WindowInfo_WNPV335(oWindow)
           Dim sNewPart As String = String.Empty
           Dim ConditionMetIn335 As Boolean = True
           If ConditionMetIn335 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "1" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(57291, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "1")
           End If
           ' The rule's main properties are set on oRule before the question lookups, because
           ' CSRuleVariableValue receives oRule. Its first argument is the same rule id that is
           ' logged when the answer matches.
           oRule.SetMainProperties(57292, 0, 0, 335, 0, 0)
           ConditionMetIn335 = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DynastieMouldingInstallationAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_DynastieMouldingInstallationAnswer, RuleSections.[Nothing], "Door Panel", "Dynastie Moulding Installation")) = "Both Sides" '# AWindow.MQuestion();
           If Not ConditionMetIn335 Then
               ' The sidelite question is looked up only when the door panel answer is not "Both
               ' Sides". Both answers are compared against the exact text "Both Sides".
               ConditionMetIn335 = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer", RuleVariableTypes.Question, winProps.QV4_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer, RuleSections.[Nothing], "Sidelite Panel", "Sidelite Dynastie Moulding Installation Option")) = "Both Sides" '# AWindow.MQuestion();

           End If
           If ConditionMetIn335 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "2" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               ' This overwrites the default of 1 set above. Both rules are logged, so the
               ' history shows 57291 followed by 57292 for a matching door.
               AddHistoryLogEntryStandardValueRule(57292, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "2")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Always returns 1 under rule 57609, whatever the window or assembly.
       ''' </summary>
       Private Function GetWindowPartValue_Case241(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 241

           Dim sNewPart As String = String.Empty
           Dim ConditionMetIn241 As Boolean = True
           If ConditionMetIn241 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "1" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(57609, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "1")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Always returns GETCURRENTAINST801 as computed, with no scaling. Whatever text the custom
       ''' value produces, including an empty string, is returned as the part value.
       ''' </summary>
       Private Function GetWindowPartValue_Case78(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 78

           Dim sNewPart As String = String.Empty
           Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
           Dim ConditionMetIn78 As Boolean = True
           If ConditionMetIn78 Then
               '# Default values or values for multiplying
               sNewPart = CustomBOMValue("GETCURRENTAINST801", New CustomBOMValueParam(oAttributes))

               rc = sNewPart
               AddHistoryLogEntryCustomFunctionRule(68059, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "GETCURRENTAINST801")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Returns GetGrillsTotalLength divided by a divisor chosen by the grille app's iGAI, then
       ''' multiplied by 12. The divisors are 156 for iGAI 1, 152 for 2 or 3, 158 for 4, and 96 for
       ''' 6 or 7. Example: a total of 312 with iGAI 1 gives 312 / 156 = 2, then 2 × 12 = 24. For
       ''' any other iGAI (0, 5, 8 and so on) no divide runs, so the same 312 comes out as 3744.
       ''' </summary>
       Private Function GetWindowPartValue_Case138(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 138

           Dim sNewPart As String = String.Empty
           Dim iResult As Single = 0
           Dim iParameter As Single = 0
           Dim grillProps As New GrilleAppInfo_WNPV138(oGrilleApp)
           Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
           Dim ConditionMetIn138 As Boolean = True
           If ConditionMetIn138 Then
               sNewPart = CustomBOMValue("GetGrillsTotalLength", New CustomBOMValueParam(oAttributes))

               ' If GetGrillsTotalLength returns an empty string, the first arithmetic step that
               ' runs replaces it with the m_sError text. Every later step then keeps that text,
               ' because it is neither numeric nor empty. Non-numeric text returned here passes
               ' through all the steps unchanged.
               rc = sNewPart
               AddHistoryLogEntryCustomFunctionRule(70507, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "GetGrillsTotalLength")
           End If

           ' The iGAI tests below are separate Ifs, not an ElseIf chain. They stay mutually
           ' exclusive only because each one compares the same value against different numbers. A
           ' new test that overlaps an existing one would apply two divides in a row.
           ConditionMetIn138 = grillProps.iGAI = 1
           If ConditionMetIn138 Then
               sNewPart = "156"
               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       ' The divisors are nonzero literals, so this step cannot divide by zero.
                       ' Results are kept as Single, so a total that does not divide evenly
                       ' carries a fraction into the multiply by 12.
                       iResult = iResult / iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "70508", "divide by")
                   End If
               End If
               AddHistoryLogEntryStandardValueRule(70508, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.FabricationPart, "156")
           End If
           ConditionMetIn138 = grillProps.iGAI = 2 '# AGrille.BOMNS == 2)
           If Not ConditionMetIn138 Then
               ConditionMetIn138 = grillProps.iGAI = 3
           End If
           If ConditionMetIn138 Then
               sNewPart = "152"
               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult / iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "70509", "divide by")
                   End If
               End If
               AddHistoryLogEntryStandardValueRule(70509, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.FabricationPart, "152")
           End If
           ConditionMetIn138 = grillProps.iGAI = 4 '# AGrille.BOMNS == 4)
           If ConditionMetIn138 Then
               sNewPart = "158"
               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult / iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "70511", "divide by")
                   End If
               End If
               AddHistoryLogEntryStandardValueRule(70511, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.FabricationPart, "158")
           End If
           ConditionMetIn138 = grillProps.iGAI = 6 '# AGrille.BOMNS == 6)
           If Not ConditionMetIn138 Then
               ConditionMetIn138 = grillProps.iGAI = 7
           End If
           If ConditionMetIn138 Then
               sNewPart = "96"
               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult / iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "70512", "divide by")
                   End If
               End If
               AddHistoryLogEntryStandardValueRule(70512, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.FabricationPart, "96")
           End If
           ' This multiply by 12 runs for every iGAI, after whichever divide applied. Moving it
           ' above the divides would change the result only through Single rounding, but it would
           ' change the order of the history entries.
           ConditionMetIn138 = True
           If ConditionMetIn138 Then
               sNewPart = "12"
               If FormatAsSingle(rc, iResult) Then      '# we now have the number in iResult
                   If FormatAsSingle(sNewPart, iParameter) Then  '# we now have the parameter in iParameter
                       iResult = iResult * iParameter
                       rc = SingleToString(iResult)
                   Else
                       rc = sNewPart
                   End If
               Else
                   '# iResult has a value of zero so either add the value or just return it.
                   If (rc.Length = 0) Then
                       rc = String.Format(m_sError, "80592", "multiply by")
                   End If
               End If
               AddHistoryLogEntryStandardValueRule(80592, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.FabricationPart, "12")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Always returns 1 under rule 53007, whatever the window or assembly.
       ''' </summary>
       Private Function GetWindowPartValue_Case280(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 280

           Dim sNewPart As String = String.Empty
           Dim ConditionMetIn280 As Boolean = True
           If ConditionMetIn280 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "1" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(53007, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "1")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Always returns 1 under rule 53351, whatever the window or assembly.
       ''' </summary>
       Private Function GetWindowPartValue_Case326(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 326

           Dim sNewPart As String = String.Empty
           Dim ConditionMetIn326 As Boolean = True
           If ConditionMetIn326 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "1" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(53351, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "1")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Always returns 1 under rule 53475, whatever the window or assembly.
       ''' </summary>
       Private Function GetWindowPartValue_Case327(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 327

           Dim sNewPart As String = String.Empty
           Dim ConditionMetIn327 As Boolean = True
           If ConditionMetIn327 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "1" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(53475, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "1")
           End If

           Return rc


       End Function

       ''' <summary>
       ''' Assemblies 20, 42, 43, 44, 66 and 168 take their value from rule R81191. Every other
       ''' assembly gets the fixed value 1 under rule 81190.
       ''' </summary>
       Private Function GetWindowPartValue_Case330(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

           '# Stores the location in the BOM where the BOM values have to be inserted
           Dim iAddLineAt As Integer = -1
           Dim rc As String = String.Empty
           Dim oRule As BOMRule = Nothing
           Dim oWindow As AWindow = SourceWindow
           Dim oWrapping As MIREVELWrapping = Nothing
           Dim oGrilleApp As AGrilleApp = Nothing
           Dim iLevel As Integer = 0

           ' This section initializes our TryStack object.
           '   this object stores information relevant to the rule tests used to dynamically 
           '   calculate hardware.   

           '   1) Set the parent child relationships.
           '   ActualPart/assembly is Wrapping (NO CONTAINER)
           '   ActualPart/assembly is Plant On (NO CONTAINER)
           '   ActualPart/assembly is Glass-Grilles (NO CONTAINER)
           Dim SourcePartGeometryID As Integer = 0
           Dim SourceAssemblyID As Integer = 0
           oWrapping = SourceWindow.ParentWrapping
           oGrilleApp = SourceWindow.GrilleApp
           '   2) initialize the object
           '   Initial TryStack object initialization is assembly independent (omit changes here)
           oRule = New BOMRule()
           oRule.Window = oWindow
           oRule.Wrapping = oWrapping
           oRule.GrilleApp = oGrilleApp

           '####################################
           '# generate assembly specific code
           '# Migrated from case 330

           Dim sNewPart As String = String.Empty
           Dim winProps As New WindowInfo_WNPV330(oWindow)
           Dim ConditionMetIn330 As Boolean = AssemblyID = 20
           If Not ConditionMetIn330 Then
               ConditionMetIn330 = AssemblyID = 42
           End If
           If Not ConditionMetIn330 Then
               ConditionMetIn330 = AssemblyID = 43
           End If
           If Not ConditionMetIn330 Then
               ConditionMetIn330 = AssemblyID = 44
           End If
           If Not ConditionMetIn330 Then
               ConditionMetIn330 = AssemblyID = 66
           End If
           If Not ConditionMetIn330 Then
               ConditionMetIn330 = AssemblyID = 168
           End If
           If ConditionMetIn330 Then
               ' For the listed assemblies, whatever R81191 returns, including an empty string,
               ' becomes the part value unchanged.
               rc = GetWindowPartValue_Case330_R81191(AssemblyID, PartID, rc, oRule, winProps)

           End If
           ' This test must stay the exact complement of the list above. An id added to only one
           ' of the two lists would either run both rules, with the fixed 1 overwriting R81191's
           ' result, or run neither and return an empty string.
           ConditionMetIn330 = Not AssemblyID = 20 AndAlso Not AssemblyID = 42 AndAlso Not AssemblyID = 43 AndAlso Not AssemblyID = 44 AndAlso Not AssemblyID = 66 AndAlso Not AssemblyID = 168
           If ConditionMetIn330 Then
               '# Because we now have a matching condition. We'll assign any values that are needed for evaluation.
               sNewPart = "1" ' SourceWindow.BASEPTypeAsStringWX
               rc = sNewPart
               AddHistoryLogEntryStandardValueRule(81190, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.FabricationPart, "1")
           End If

           Return rc


       End Function


#End Region

   End Class
