' Decides, for one window and one assembly instruction, whether the instruction is kept (True) or
' filtered (False). Each Case method builds its own window info object from the source window and
' runs one or more rules against it. Every rule that filters calls AddHistoryLogEntryFilterRule
' with its own rule number, the assembly and instruction IDs, and the Filtered action on the
' Instruction target. Most cases depend on a single custom condition, ICAP114 or ICAP136, whose
' result is stored on the window info object with a not-set flag beside it. Case136 splits by
' product type into two helper methods and then applies further checks; all its steps share one
' running result that can only fall from True to False.
#Region "Option Statements"

Option Strict Off
Option Explicit On

#End Region

#Region "Imports Statements"

Imports ZALDETIA.DataFramework
#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the instruction only while custom condition ICAP114 holds for this window. The result
    ''' starts at True, so a True from the condition needs no further action.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case684(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        ' Every call builds a new properties object over the same window. Whether the stored
        ' condition state carries over depends on what that object reads from the window.
        Dim winProps As New WindowInfo_WNAIE684(SourceWindow)
        ' The flag and the value are written as a pair: the value first, then the flag is cleared.
        ' Clearing the flag without storing the value would leave CF_ICAP114 at whatever it held
        ' before, and that value would be taken as the condition's answer.
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        ' The stored value is tested here even when it was not computed in this call, so a result
        ' cached earlier decides the outcome.
        If Not winProps.CF_ICAP114 Then
            result = False
            ' Result is already False when it is passed in. The log entry therefore records the
            ' outcome of the filtering rule as well as its number.
            Call AddHistoryLogEntryFilterRule(58601, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same ICAP114 check as Case684, read through the WindowInfo_WNAIE685 properties. A filter is
    ''' logged under its own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case685(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE685(SourceWindow)
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        If Not winProps.CF_ICAP114 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58602, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Same ICAP114 gate, reading state from WindowInfo_WNAIE115, with its own rule number in the
    ''' log.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case115(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE115(SourceWindow)
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        If Not winProps.CF_ICAP114 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58603, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP114 gate over WindowInfo_WNAIE116. Only the properties type and the logged rule number
    ''' differ from the cases above.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case116(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE116(SourceWindow)
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        If Not winProps.CF_ICAP114 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58604, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP114 gate over WindowInfo_WNAIE117, logged with its own rule number when the condition
    ''' fails.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case117(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE117(SourceWindow)
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        If Not winProps.CF_ICAP114 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58605, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP114 gate over WindowInfo_WNAIE118. True is returned whenever the condition holds.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case118(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE118(SourceWindow)
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        If Not winProps.CF_ICAP114 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58606, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP114 gate over WindowInfo_WNAIE119, same flag-then-value pattern.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case119(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE119(SourceWindow)
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        If Not winProps.CF_ICAP114 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58607, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP114 gate over WindowInfo_WNAIE120. This is the last of the ICAP114 cases in this file.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case120(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE120(SourceWindow)
        If winProps.CFNotSet_ICAP114 Then
            winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP114 = False
        End If
        If Not winProps.CF_ICAP114 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58608, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Runs four rules in order against one shared result. Later rules can only set result to
    ''' False, never back to True, so the instruction is kept only if every step passes. Several
    ''' rules can fire for one call, and each one writes its own history entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case136(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE136(SourceWindow)
        ' This test and the next one are complementary, so for a given iPType exactly one helper
        ' runs. Each helper receives the current result and returns it either unchanged or lowered
        ' to False.
        If Not winProps.iPType = ProductTypes.PT_HORIZONTAL_GLIDER_PATIO_DOOR Then
            result = CSAssemblyInstructionFiltering_Case136_R58611(SourceWindow, AssemblyID, InstructionID, result, winProps)
        End If
        ' The patio door type is checked against sidelite answers instead of door panel answers.
        If winProps.iPType = ProductTypes.PT_HORIZONTAL_GLIDER_PATIO_DOOR Then
            result = CSAssemblyInstructionFiltering_Case136_R58612(SourceWindow, AssemblyID, InstructionID, result, winProps)
        End If
        ' The ICAP48 condition is checked even when a helper has already filtered the instruction,
        ' so its history entry can be written as well.
        If winProps.CFNotSet_ICAP48 Then
            winProps.CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP48 = False
        End If
        If Not winProps.CF_ICAP48 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58856, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        ' Door glass quantity 3, 4 or 5, or sidelite quantity 3 or 4, filters the instruction
        ' whatever the product type. For example, a non patio door with door quantity "3" passes
        ' R58611 but is still filtered here. Of the door quantities R58611 accepts, only "2" gets
        ' past both rules.
        If winProps.QV2_DoorPanel_GlassQuantityAnswer = "3" OrElse winProps.QV2_DoorPanel_GlassQuantityAnswer = "4" OrElse winProps.QV8_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse winProps.QV8_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse winProps.QV2_DoorPanel_GlassQuantityAnswer = "5" Then
            result = False
            Call AddHistoryLogEntryFilterRule(59266, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        ' Returns True only if no rule above fired.
        Return result
    End Function

    ''' <summary>
    ''' rc is passed ByVal, so setting it to False changes only the returned value. The caller must
    ''' assign the return value for the result to take effect. SourceWindow is not read here.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case136_R58611(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE136) As Boolean
        ' In Visual Basic AndAlso binds tighter than OrElse. The test therefore filters when the
        ' door glass quantity is none of "2", "3" or "4", or the family is "No Glass", or the size
        ' contains Top, Arch or OVAL in any case. A Nothing quantity compares unequal to each
        ' literal and so is filtered. The IsNullOrEmpty guards keep IndexOf from running on
        ' Nothing. For example, quantity "2" with size "half arch" matches "Arch" and is filtered.
        If Not winProps.QV2_DoorPanel_GlassQuantityAnswer = "2" AndAlso Not winProps.QV2_DoorPanel_GlassQuantityAnswer = "3" AndAlso Not winProps.QV2_DoorPanel_GlassQuantityAnswer = "4" OrElse winProps.QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse (String.IsNullOrEmpty(winProps.QV4_DoorPanel_GlassSizeAnswer) = False AndAlso winProps.QV4_DoorPanel_GlassSizeAnswer.IndexOf("Top", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (String.IsNullOrEmpty(winProps.QV4_DoorPanel_GlassSizeAnswer) = False AndAlso winProps.QV4_DoorPanel_GlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (String.IsNullOrEmpty(winProps.QV4_DoorPanel_GlassSizeAnswer) = False AndAlso winProps.QV4_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            rc = False
            Call AddHistoryLogEntryFilterRule(58609, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Applies the sidelite version of the R58611 rule for patio doors, with the same ByVal rc
    ''' pattern. SourceWindow is not read here.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case136_R58612(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE136) As Boolean
        ' Filters on a sidelite size containing Top, Arch or OVAL (case-insensitive), a "No Glass"
        ' family, or a quantity other than "2", "3" or "4". Here the quantity test is
        ' parenthesised explicitly, but its meaning matches the door version. For example,
        ' quantity "4" with size "Full" passes this rule, but the quantity check in Case136 then
        ' filters it.
        If (String.IsNullOrEmpty(winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer) = False AndAlso winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Top", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (String.IsNullOrEmpty(winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer) = False AndAlso winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (String.IsNullOrEmpty(winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer) = False AndAlso winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse winProps.QV7_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse (Not winProps.QV8_SidelitePanel_SideliteGlassQuantityAnswer = "2" AndAlso Not winProps.QV8_SidelitePanel_SideliteGlassQuantityAnswer = "3" AndAlso Not winProps.QV8_SidelitePanel_SideliteGlassQuantityAnswer = "4") Then
            rc = False
            Call AddHistoryLogEntryFilterRule(58610, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Keeps the instruction only while custom condition ICAP136 holds. The caching pattern is the
    ''' same as in the ICAP114 cases, but with a separate flag and value pair, so the two conditions
    ''' never share a cached answer.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case143(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE143(SourceWindow)
        ' The ICAP136 value is computed only when its own not-set flag is raised on the
        ' WindowInfo_WNAIE143 object.
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58613, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE145. Its rule number is the next one after Case143's, even
    ''' though the case number is not.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case145(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE145(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58614, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE144, logging its own rule number when the condition fails.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case144(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE144(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58615, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE146. It returns True unless the condition is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case146(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE146(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58616, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE147, with the same flag-then-value order.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case147(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE147(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58617, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE148. The assembly and instruction IDs are passed straight
    ''' through to the history log.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case148(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE148(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58618, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE149, with its own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case149(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE149(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58619, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE150. Only the properties type and rule number differ from
    ''' Case143.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case150(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE150(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58620, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE151, which writes a single history entry when it filters.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case151(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE151(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58621, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE152, with the same cached condition pattern.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case152(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE152(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58622, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE153, logged with its own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case153(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE153(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58623, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE154. It returns True whenever the condition holds.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case154(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE154(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58624, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ICAP136 gate over WindowInfo_WNAIE155. This is the last case here, and like the others it
    ''' runs a single rule, so at most one history entry is written.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case155(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim result As Boolean = True
        Dim winProps As New WindowInfo_WNAIE155(SourceWindow)
        If winProps.CFNotSet_ICAP136 Then
            winProps.CF_ICAP136 = CustomCondition("ICAP136", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP136 = False
        End If
        If Not winProps.CF_ICAP136 Then
            result = False
            Call AddHistoryLogEntryFilterRule(58625, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Instruction)
        End If
        Return result
    End Function

End Class
