Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Component Declarations and Definitions for the Answer-Driven Assembly Filtering Engine "

    ''' <summary>
    ''' Returns True only when every rule passes. A failing rule sets the result to False and
    ''' logs its rule number. Later rules still run, so a product that fails several rules gets
    ''' one log entry per failed rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case109(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Starts as True so a product that trips no rule keeps the part. Nothing in this
        ' method sets it back to True once a rule has failed.
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE109(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C4] NOT MET
            If .CFNotSet_A11I596C4 Then
                ' CustomCondition runs only while the not-set flag is raised. Its result is
                ' stored on the WindowInfo, so any later read on this instance reuses the
                ' stored value instead of calling it again.
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                ' The flag is cleared only after the value is stored. If CustomCondition
                ' throws, the flag stays raised and the next check evaluates it again.
                .CFNotSet_A11I596C4 = False
            End If
            ' A condition that is not met drops the part. A met condition passes this rule and
            ' writes no log entry.
            If Not .CF_A11I596C4 Then
                ReturnCode = False
                ' ReturnCode is already False here, so the log records this rule number
                ' together with the failing outcome.
                AddHistoryLogEntryFilterRule(48606, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ' This branch runs when the style answer for the product's kind is not
                ' Executive Panel. For Elevator_Door only the sidelite style is checked; for
                ' every other type only the slab style is checked. For example, a Door with
                ' slab Executive Panel keeps the part, but an Elevator_Door with slab
                ' Executive Panel and any other sidelite style drops it.
                ReturnCode = False
                ' Each case logs its own rule numbers, so the history shows which case dropped
                ' the part.
                AddHistoryLogEntryFilterRule(57277, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Applies the same two rules as Case109. Only the WindowInfo type and the logged rule
    ''' numbers differ.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case110(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE110(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C4] NOT MET
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            If Not .CF_A11I596C4 Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(48607, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57278, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Keeps the part only for multipoint-lock hardware on anything other than a Glass Only
    ''' unit.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case121(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE121(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Hardware, Hardware Type Answer] NOT EQUALS [Multipoint Lock Installed]
            If Not (.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed") AndAlso
                Not (.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)") AndAlso
                Not (.QV2_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active") Then
                ' The part is kept only when the hardware answer is exactly one of the three
                ' listed lock answers. Any other answer drops it, including one that was never
                ' set, because Nothing compared with a non-empty string is never equal.
                ReturnCode = False
                AddHistoryLogEntryFilterRule(49415, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Unit Type, Unit Type Answer] EQUALS [Glass Only]
            If .QV4_UnitType_UnitTypeAnswer = "Glass Only" Then
                ' This check still runs after the first rule has failed. A Glass Only unit
                ' with other hardware therefore logs both 49415 and 79791.
                ReturnCode = False
                AddHistoryLogEntryFilterRule(79791, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Requires one of the listed direct-set sidelite options. It also drops the part for
    ''' Elevator_Door units whose sidelite panel is not needed.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case122(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE122(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Unit Type, Direct Set Sidelite Options Answer] NOT EQUALS [1/2 Lite]
            If Not (.QV2_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite") AndAlso
                Not (.QV2_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite") AndAlso
                Not (.QV2_UnitType_DirectSetSideliteOptionsAnswer = "53") AndAlso
                Not (.QV2_UnitType_DirectSetSideliteOptionsAnswer = "64") AndAlso
                Not (.QV2_UnitType_DirectSetSideliteOptionsAnswer = "Other") Then
                ' Any of the five listed options passes this rule. An answer outside the list,
                ' or no answer, drops the part.
                ReturnCode = False
                AddHistoryLogEntryFilterRule(50618, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Sidelite Panel, Sidelite Panel Needed Answer] EQUALS [Panel Not Needed]
            If .iPType = ProductTypes.Elevator_Door AndAlso .QV4_SidelitePanel_SidelitePanelNeededAnswer = "Panel Not Needed" Then
                ' This applies only when iPType is Elevator_Door. Other product types that
                ' answer Panel Not Needed keep the part under this rule.
                ReturnCode = False
                AddHistoryLogEntryFilterRule(60353, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

    ''' <summary>
    ''' The first rule keeps the part if any one of several hardware answers matches. The second
    ''' rule drops it for certain direct-set options on doors.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case123(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        ' The WindowInfo is held in a named variable rather than With New so the same instance
        ' can be passed to the helper below.
        Dim winProps As New WindowInfo_WNAE123(SourceWindow)
        With winProps
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Hardware, Hardware Type Answer] NOT EQUALS [Multipoint Lock Installed]
            If Not (.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed") AndAlso
                Not (.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)") AndAlso
                Not (.QV2_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active") AndAlso
                Not (.QV3_Hardware_DoorKnockerAnswer = "Baldwin Colonial - Brass (Lifetime Finish)") AndAlso
                Not (.QV3_Hardware_DoorKnockerAnswer = "Baldwin Colonial - Satin Nickel") AndAlso
                Not (.QV3_Hardware_DoorKnockerAnswer = "Baldwin Colonial - Aged Pewter") AndAlso
                Not (.QV3_Hardware_DoorKnockerAnswer = "Baldwin French - Brass (Lifetime Finish)") AndAlso
                Not (.QV3_Hardware_DoorKnockerAnswer = "Baldwin French - Satin Nickel") AndAlso
                Not (.QV4_Hardware_PeepSiteAnswer = "Brass Door Viewer (160 deg.) - Fire Rated") AndAlso
                Not (.QV4_Hardware_PeepSiteAnswer = "Chrome Door Viewer (160 deg.) - Fire Rated") AndAlso
                Not (.QV4_Hardware_PeepSiteAnswer = "Peep 1") AndAlso
                Not (.QV4_Hardware_PeepSiteAnswer = "Peep 2") AndAlso
                Not (.QV5_Hardware_MailSlotAnswer = "Installed Dr Hahn Mailbox") Then
                ' The part is dropped only when none of the thirteen answers across the four
                ' questions matches. A single match anywhere keeps it; for example, a Satin
                ' Nickel Baldwin Colonial knocker with no multipoint lock passes.
                ReturnCode = False
                AddHistoryLogEntryFilterRule(50806, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Unit Type, Direct Set Sidelite Options Answer] EQUALS [PVC Direct Set]
            If .iPType = ProductTypes.Door OrElse .iPType = ProductTypes.Elevator_Door OrElse .iBasePType = ProductTypes.Elevator_Door OrElse .iBasePType = ProductTypes.Door Then
                ' The helper receives ReturnCode by value, so its result must be assigned
                ' back. It only ever sets False, so a failure from the first rule survives.
                ' The helper runs only when either iPType or iBasePType is Door or
                ' Elevator_Door; other products skip this rule entirely.
                ReturnCode = CSAssemblyFiltering_Case123_R74353(SourceWindow, AssemblyID, ReturnCode, winProps)
            End If
        End With
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Returns rc unchanged unless the direct-set sidelite option is PVC Direct Set or Full
    ''' Lite. In that case it returns False and logs rule 74352.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case123_R74353(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE123) As Boolean
        With winProps
            If .QV7_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" OrElse .QV7_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" Then
                rc = False
                AddHistoryLogEntryFilterRule(74352, rc, AssemblyID)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Requires a rectangular shape and one of six unit types. Each failing rule logs
    ''' separately, so a non-rectangular Glass Only unit logs both 53018 and 73478.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case124(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE124(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Product Type] NOT EQUALS [Rectangular]
            If Not (.iShape = WindowTypes.Rectangle) Then
                ' This compares iShape, not the product type. Any shape other than Rectangular
                ' drops the part.
                ReturnCode = False
                AddHistoryLogEntryFilterRule(53018, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Unit Type, Unit Type Answer] NOT EQUALS [Complete Unit]
            If Not (.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso
                Not (.QV2_UnitType_UnitTypeAnswer = "Frame Only") AndAlso
                Not (.QV2_UnitType_UnitTypeAnswer = "Interior Capping") AndAlso
                Not (.QV2_UnitType_UnitTypeAnswer = "Exterior Capping") AndAlso
                Not (.QV2_UnitType_UnitTypeAnswer = "Frame Extensions") AndAlso
                Not (.QV2_UnitType_UnitTypeAnswer = "Brickmould") Then
                ' A unit type outside the six listed answers drops the part, and so does a
                ' unit type that was never set.
                ReturnCode = False
                AddHistoryLogEntryFilterRule(73478, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

#End Region

#Region " CSAssemblyFiltering_Case103 "

    ''' <summary>
    ''' Drops the part only when both custom conditions are unmet. It also applies the same
    ''' Executive Panel rule as Case109.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case103(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE103(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C3] NOT MET AND [A11I596C4] NOT MET
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ' Matched becomes True only when A11I596C3 is not met. Only then does A11I596C4
            ' need checking.
            Dim Matched As Boolean = Not .CF_A11I596C3
            If Matched Then
                ' A11I596C4 is evaluated only on this path. When A11I596C3 is met,
                ' CustomCondition for A11I596C4 is never called and Matched stays False.
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                Matched = Not .CF_A11I596C4
            End If
            ' The part is dropped only when both conditions are unmet. For example, if
            ' A11I596C3 is unmet but A11I596C4 is met, the part is kept and no 48596 entry is
            ' written.
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(48596, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57270, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

#End Region

#Region " CSAssemblyFiltering_Case104 "

    ''' <summary>
    ''' Applies the same rules as Case103 and logs its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case104(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE104(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C3] NOT MET AND [A11I596C4] NOT MET
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            Dim Matched As Boolean = Not .CF_A11I596C3
            If Matched Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                Matched = Not .CF_A11I596C4
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(48602, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57272, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

#End Region

#Region " CSAssemblyFiltering_Case105 "

    ''' <summary>
    ''' Applies the same rules as Case103 and logs its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case105(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE105(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C3] NOT MET AND [A11I596C4] NOT MET
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            Dim Matched As Boolean = Not .CF_A11I596C3
            If Matched Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                Matched = Not .CF_A11I596C4
            End If
            If Matched Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(48600, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57273, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

#End Region

#Region " CSAssemblyFiltering_Case106 "

    ''' <summary>
    ''' Applies the same rules as Case109 and logs its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case106(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE106(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C4] NOT MET
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            If Not .CF_A11I596C4 Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(48603, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57274, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

#End Region

#Region " CSAssemblyFiltering_Case107 "

    ''' <summary>
    ''' Applies the same rules as Case109 and logs its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case107(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE107(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C4] NOT MET
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            If Not .CF_A11I596C4 Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(48604, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57275, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

#End Region

#Region " CSAssemblyFiltering_Case108 "

    ''' <summary>
    ''' Applies the same rules as Case109 and logs its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case108(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        With New WindowInfo_WNAE108(SourceWindow)
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   CustomCondition: [A11I596C4] NOT MET
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            If Not .CF_A11I596C4 Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(48605, ReturnCode, AssemblyID)
            End If
            'Answer-Driven Assembly Filtering Engine Intelligence...
            '   Original Intelligence Label: [Match-Window-Condition-With-Value]
            '   MatchExpression.Value: [Door Panel, Steel Slab Style Answer] NOT EQUALS [Executive Panel]
            '   MatchExpression.Value: [Sidelite Panel, Steel Sidelite Style Answer] NOT EQUALS [Executive Panel]
            If (Not (.iPType = ProductTypes.Elevator_Door) AndAlso Not (.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")) OrElse
                (.iPType = ProductTypes.Elevator_Door AndAlso Not (.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")) Then
                ReturnCode = False
                AddHistoryLogEntryFilterRule(57276, ReturnCode, AssemblyID)
            End If
        End With
        Return ReturnCode
    End Function

#End Region

End Class
