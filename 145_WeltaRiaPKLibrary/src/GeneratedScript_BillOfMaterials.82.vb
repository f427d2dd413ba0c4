' Decides, for one window and one assembly instruction, whether the instruction's source material
' is kept in the bill of materials; each private function returns True to keep it and False to
' omit it. Every function wraps the window in its own case-specific info object (two also wrap the
' window's grille app), starts from True and tests its rules from top to bottom. A matching rule
' overwrites the result and at once records a history entry through AddHistoryLogEntryFilterRule,
' carrying its rule number, the new result and an omitted or added action. When several rules
' match, every match is logged and the last one decides. Some rules pass the decision to
' CustomCondition, giving it a condition name and a parameter built from the source window.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Two independent omit rules; neither sets result back to True, so the material is kept only
    ''' when neither matches, and both are logged when both match.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case44(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE44 = New WindowInfo_WNAIE44(CurrentWindow)
        ' The IsNullOrEmpty guard keeps IndexOf from running on Nothing; the search ignores case,
        ' so a type text such as "horizontal SLIDING" matches, while Nothing or "" skips this
        ' rule.
        If (String.IsNullOrEmpty(_WindowInfo.sPType) = False AndAlso _WindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then 
            result = False
            AddHistoryLogEntryFilterRule(53166, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        ' Either test alone is enough: a series ID of 20 omits the material whatever the type
        ' number is.
        If (_WindowInfo.iSeriesID = 20 OrElse  _WindowInfo.iPType = 83) Then 
            result = False
            AddHistoryLogEntryFilterRule(70663, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Omits unconditionally first and then lets the second rule re-add the material, so the result
    ''' is True only when that second rule matches; the starting True is always replaced.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case489(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE489 = New WindowInfo_WNAIE489(CurrentWindow)
        ' The condition is the literal True, so this entry is written and result is set to False
        ' on every call, before the add rule is checked.
        If (true) Then 
            result = False
            AddHistoryLogEntryFilterRule(28698, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        ' AndAlso binds tighter than OrElse, so this reads as the interior-frame answer alone, or
        ' one of six assembly-ID and custom-condition pairs. Example: AssemblyID 48 keeps the
        ' material only if "A11I482Cas" holds for the window, while AssemblyID 50 can be kept only
        ' by the frame answer. Because of short-circuiting, CustomCondition runs only for a
        ' matching assembly ID and only when no earlier operand was already true.
        If (_WindowInfo.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" OrElse  AssemblyID = 29 AndAlso  CustomCondition("A11I481Cas",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  AssemblyID = 48 AndAlso  CustomCondition("A11I482Cas",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  AssemblyID = 49 AndAlso  CustomCondition("A11I483Cas",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  AssemblyID = 164 AndAlso  CustomCondition("A11I481Cas",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  AssemblyID = 165 AndAlso  CustomCondition("A11I482Cas",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  AssemblyID = 166 AndAlso  CustomCondition("A11I483Cas",new CustomWindowBOMExclusionConditionParam(SourceWindow))) Then 
            result = True
            AddHistoryLogEntryFilterRule(28699, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasAddedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Keeps the material only when the template-required answer equals "Yes"; any other text,
    ''' including an empty answer, omits it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case960(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE960 = New WindowInfo_WNAIE960(CurrentWindow)
        If (_WindowInfo.QV2_UnitType_TemplateRequiredAnswer <> "Yes") Then 
            result = False
            AddHistoryLogEntryFilterRule(73290, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        Return result
    End Function
    
    ''' <summary>
    ''' Single sliding-type rule, the same test as in case 44 but logged under its own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case692(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE692 = New WindowInfo_WNAIE692(CurrentWindow)
        If (String.IsNullOrEmpty(_WindowInfo.sPType) = False AndAlso _WindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then 
            result = False
            AddHistoryLogEntryFilterRule(66231, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        Return result
    End Function
    
    ''' <summary>
    ''' Allow-list rule: the material is kept only for the four listed sill answers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case693(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE693 = New WindowInfo_WNAIE693(CurrentWindow)
        ' Each test is plain string inequality, so the answer must equal one listed text;
        ' "Standard" keeps the material, while a Nothing answer, which VB compares as empty, omits
        ' it.
        If (_WindowInfo.QV2_Frame_SillTypeAnswer <> "Granite (7 1/4"" only)" AndAlso  _WindowInfo.QV2_Frame_SillTypeAnswer <> "Standard" AndAlso  _WindowInfo.QV2_Frame_SillTypeAnswer <> "Low Profile Sill" AndAlso  _WindowInfo.QV2_Frame_SillTypeAnswer <> "Handicapped") Then 
            result = False
            AddHistoryLogEntryFilterRule(60371, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Chooses which glass-family answer to test by type number, then lets series 20 override any
    ''' omission.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case587(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE587 = New WindowInfo_WNAIE587(CurrentWindow)
        ' By precedence this groups as (type not 39 and door glass family outside the two standard
        ' answers) or (type 39 and sidelite glass family outside the same two). Example: type 39
        ' with a sidelite answer of "Standard Quick Ship" does not match, whatever the door glass
        ' answer is, because the door answer is never read for type 39.
        If (_WindowInfo.iPType <> 39 AndAlso _WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship" AndAlso _WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" OrElse  _WindowInfo.iPType = 39 AndAlso _WindowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line" AndAlso _WindowInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Quick Ship") Then 
            result = False
            AddHistoryLogEntryFilterRule(48355, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        ' Runs after the omit rule, so series 20 always ends with True and an added entry, even
        ' when an omitted entry was already logged above.
        If (_WindowInfo.iSeriesID = 20) Then 
            result = True
            AddHistoryLogEntryFilterRule(68718, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasAddedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Combines a grille-app rule with a glazing rule; both only omit, so either one matching is
    ''' enough to drop the material.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case995(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim CurrentGrillApp As AGrilleApp = Nothing
        ' The grille app is read from the window and wrapped on its own so its iGAI value can be
        ' tested alongside the window's fields.
        CurrentGrillApp = CurrentWindow.Grilleapp
        Dim _GrilleApp As GrilleAppInfo_WNAIE995 = new GrilleAppInfo_WNAIE995(CurrentGrillApp)
        Dim _WindowInfo As WindowInfo_WNAIE995 = New WindowInfo_WNAIE995(CurrentWindow)
        ' Grille values 0 and 10 both omit the material; any other value leaves this rule
        ' unmatched.
        If (_GrilleApp.iGAI = 0 OrElse  _GrilleApp.iGAI = 10) Then 
            result = False
            AddHistoryLogEntryFilterRule(75468, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        ' Matches when the series is 1 or 18, the glazing answer is the thermo
        ' interior-and-exterior text, and the named custom condition holds; AndAlso skips
        ' CustomCondition for other series or answers.
        If ((_WindowInfo.iSeriesID = 1 AndAlso _WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior") AndAlso CustomCondition("DoesAssemblyNameContainInteriorRow",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  _WindowInfo.iSeriesID = 18 AndAlso _WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso CustomCondition("DoesAssemblyNameContainInteriorRow",new CustomWindowBOMExclusionConditionParam(SourceWindow))) Then 
            result = False
            AddHistoryLogEntryFilterRule(86207, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Same two rules as case 995 with rule numbers one higher, so the two cases decide alike but
    ''' log separately.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case996(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim CurrentGrillApp As AGrilleApp = Nothing
        CurrentGrillApp = CurrentWindow.Grilleapp
        Dim _GrilleApp As GrilleAppInfo_WNAIE996 = new GrilleAppInfo_WNAIE996(CurrentGrillApp)
        Dim _WindowInfo As WindowInfo_WNAIE996 = New WindowInfo_WNAIE996(CurrentWindow)
        If (_GrilleApp.iGAI = 0 OrElse  _GrilleApp.iGAI = 10) Then 
            result = False
            AddHistoryLogEntryFilterRule(75469, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        If ((_WindowInfo.iSeriesID = 1 AndAlso _WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior") AndAlso CustomCondition("DoesAssemblyNameContainInteriorRow",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  _WindowInfo.iSeriesID = 18 AndAlso _WindowInfo.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso CustomCondition("DoesAssemblyNameContainInteriorRow",new CustomWindowBOMExclusionConditionParam(SourceWindow))) Then 
            result = False
            AddHistoryLogEntryFilterRule(86208, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Two omit rules linked only through the result; the first asks CustomCondition and the second
    ''' checks the type number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case861(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE861 = New WindowInfo_WNAIE861(CurrentWindow)
        ' OrElse evaluates the second custom condition only when the first returns False.
        If (CustomCondition("AcI755Cpto",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  CustomCondition("AcI755Cmts",new CustomWindowBOMExclusionConditionParam(SourceWindow))) Then 
            result = False
            AddHistoryLogEntryFilterRule(70141, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        ' Keeps the material only for type numbers 24, 25 and 26; type 27, for example, is omitted
        ' here even if no custom condition matched.
        If (_WindowInfo.iPType <> 24 AndAlso _WindowInfo.iPType <> 25 AndAlso _WindowInfo.iPType <> 26) Then 
            result = False
            AddHistoryLogEntryFilterRule(70149, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Same rules as case 861 with the type tests reordered, which does not change the outcome, and
    ''' with its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case862(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE862 = New WindowInfo_WNAIE862(CurrentWindow)
        If (CustomCondition("AcI755Cpto",new CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse  CustomCondition("AcI755Cmts",new CustomWindowBOMExclusionConditionParam(SourceWindow))) Then 
            result = False
            AddHistoryLogEntryFilterRule(70142, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        If (_WindowInfo.iPType <> 25 AndAlso _WindowInfo.iPType <> 24 AndAlso _WindowInfo.iPType <> 26) Then 
            result = False
            AddHistoryLogEntryFilterRule(70150, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Omits the material whenever the custom condition "IsToplitePresent" is false for the window.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case543(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE543 = New WindowInfo_WNAIE543(CurrentWindow)
        If (Not CustomCondition("IsToplitePresent",new CustomWindowBOMExclusionConditionParam(SourceWindow))) Then 
            result = False
            AddHistoryLogEntryFilterRule(44600, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        Return result
    End Function
    
    ''' <summary>
    ''' Same shape as case 489: an unconditional omit followed by an add rule, so the result is True
    ''' only when the U-value rule matches.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case658(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE658 = New WindowInfo_WNAIE658(CurrentWindow)
        If (true) Then 
            result = False
            AddHistoryLogEntryFilterRule(55885, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        ' Uses the door-panel U-value unless the type number is 39, where the sidelite U-value is
        ' used, and requires 0 < value <= 9999. Example: type 39 with a sidelite value of 1.8 is
        ' added; 0, a negative value or 10000 leaves the earlier False in place.
        If (_WindowInfo.iPType <> 39 AndAlso _WindowInfo.QV2_DoorPanel_UvaluemetricFloatValue <= 9999 AndAlso _WindowInfo.QV2_DoorPanel_UvaluemetricFloatValue > 0 OrElse  _WindowInfo.iPType = 39 AndAlso _WindowInfo.QV4_SidelitePanel_SideliteUvaluemetricFloatValue <= 9999 AndAlso _WindowInfo.QV4_SidelitePanel_SideliteUvaluemetricFloatValue > 0) Then 
            result = True
            AddHistoryLogEntryFilterRule(55825, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasAddedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Same rules as case 658, with different rule numbers in its log entries.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case657(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE657 = New WindowInfo_WNAIE657(CurrentWindow)
        If (true) Then 
            result = False
            AddHistoryLogEntryFilterRule(55886, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        If (_WindowInfo.iPType <> 39 AndAlso _WindowInfo.QV2_DoorPanel_UvaluemetricFloatValue <= 9999 AndAlso _WindowInfo.QV2_DoorPanel_UvaluemetricFloatValue > 0 OrElse  _WindowInfo.iPType = 39 AndAlso _WindowInfo.QV4_SidelitePanel_SideliteUvaluemetricFloatValue <= 9999 AndAlso _WindowInfo.QV4_SidelitePanel_SideliteUvaluemetricFloatValue > 0) Then 
            result = True
            AddHistoryLogEntryFilterRule(55829, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasAddedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' Single sliding-type omit rule, the same test as in case 44.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case453(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE453 = New WindowInfo_WNAIE453(CurrentWindow)
        If (String.IsNullOrEmpty(_WindowInfo.sPType) = False AndAlso _WindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then 
            result = False
            AddHistoryLogEntryFilterRule(53168, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        Return result
    End Function
    
    ''' <summary>
    ''' Three independent omit rules; a window matching all three gets three omitted entries and a
    ''' single False result.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case460(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        
        Dim _WindowInfo As WindowInfo_WNAIE460 = New WindowInfo_WNAIE460(CurrentWindow)
        If (String.IsNullOrEmpty(_WindowInfo.sPType) = False AndAlso _WindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then 
            result = False
            AddHistoryLogEntryFilterRule(53169, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        END IF
        ' Type number 1 alone is enough to omit, regardless of the sliding text.
        If (_WindowInfo.iPType = 1) Then 
            result = False
            AddHistoryLogEntryFilterRule(53912, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        ' Requires an exact match on the mulling construction answer; any other answer leaves the
        ' result as the earlier rules set it.
        If (_WindowInfo.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then 
            result = False
            AddHistoryLogEntryFilterRule(57792, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.MatWasOmittedBecauseFilter, BomHistoryTargets.ActionOnSourceMAterial)
        End If
        Return result
    End Function
    
End Class
