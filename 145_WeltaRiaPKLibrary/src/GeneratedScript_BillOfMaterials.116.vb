' Adds bill-of-materials filtering rules to a partial class, covering part-instruction filters for
' cases 417, 1046 and 1055 and the assembly routing-code filter override. Each shown entry point
' builds a WindowInfo_* property object from the window and starts rc at True. It then passes rc
' and that object through rule functions, each of which returns rc updated or unchanged, so the
' last rule to write it decides the result. Custom conditions are evaluated lazily by
' CustomCondition and cached on the property object through paired CFNotSet_/CF_ fields, so one
' object must be shared by all rules in an evaluation for the cache to help. In the shown rules,
' every change to rc is logged through AddHistoryLogEntryFilterRule with the rule number, a Set or
' Reset action, and a Line or Routing target.
Imports System.Math
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Class "

#Region "R90453     Bill of Materials Window Part Instruction Filtering: This rule applies if the window unit type is 'Triple - Sealed Unit' and part id is 446."

    ''' <summary>
    ''' Rule R90453 for case 417 returns the incoming rc unchanged unless one of two AND chains
    ''' holds, in which case it hands off to R90454. The first chain is part 446 with triple
    ''' glazing, ISINSTEND800|-366 true and IsInstLength800&gt;13 false. The second is part 76 with
    ''' double glazing, ISINSTEND799|-366 true and IsInstLength799&gt;13 false.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case417_R90453( _
        ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As Boolean, _
        ByVal winProps As WindowInfo_WNPIE417) _
        As Boolean
        Dim case_expression As Boolean

        ' Because AndAlso short-circuits and each later test sits inside an If on case_expression,
        ' a custom condition is evaluated only once the earlier terms of its chain are already
        ' true, which avoids needless CustomCondition calls.
        case_expression = PartID = 446 AndAlso _
           winProps.QV9_Glass_GlazingMethodAnswer = "Triple - Sealed Unit"
        If case_expression Then
            ' The result is computed on first use and cached on winProps, and clearing the NotSet
            ' flag stops later rules sharing this winProps from calling CustomCondition again. If
            ' the flag is cleared before CF_ is assigned, the cached value would be wrong.
            If winProps.CFNotSet_ISINSTEND800366 Then
                winProps.CF_ISINSTEND800366 = CustomCondition("ISINSTEND800|-366", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ISINSTEND800366 = False
            End If
            case_expression = winProps.CF_ISINSTEND800366
        End If
        If case_expression Then
            If winProps.CFNotSet_IsInstLength80013 Then
                winProps.CF_IsInstLength80013 = CustomCondition("IsInstLength800>13", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_IsInstLength80013 = False
            End If
            ' The length condition counts against the rule, so the chain holds only when the
            ' instruction-end condition is true and the length condition is false.
            case_expression = Not winProps.CF_IsInstLength80013
        End If
        ' Any failed step in the first chain leaves case_expression False, which falls through to
        ' the second chain, making the whole test an OR of the two chains. For example, PartID 76
        ' with "Double - Sealed Unit" fails the 446 check immediately, so the 800 conditions are
        ' never evaluated and the 799 conditions decide.
        If Not case_expression Then
            case_expression = PartID = 76 AndAlso _
               winProps.QV9_Glass_GlazingMethodAnswer = "Double - Sealed Unit"
            If case_expression Then
                If winProps.CFNotSet_ISINSTEND799366 Then
                    winProps.CF_ISINSTEND799366 = CustomCondition("ISINSTEND799|-366", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_ISINSTEND799366 = False
                End If
                case_expression = winProps.CF_ISINSTEND799366
            End If
            If case_expression Then
                If winProps.CFNotSet_IsInstLength79913 Then
                    winProps.CF_IsInstLength79913 = CustomCondition("IsInstLength799>13", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_IsInstLength79913 = False
                End If
                case_expression = Not winProps.CF_IsInstLength79913
            End If
        End If
        ' With PartID 446, triple glazing, ISINSTEND800|-366 true and IsInstLength800>13 false,
        ' the first chain holds, the second is skipped, and rc comes back True from R90454.
        If case_expression Then
            rc = CSAssemblyPartInstructionFiltering_Case417_R90454(SourceWindow, AssemblyID, PartID, InstructionID, rc, winProps)
        End If
        Return rc

    End Function 'CSAssemblyPartInstructionFiltering_Case417_R90453

#End Region

#Region "R90454     End R90453 false"
    ''' <summary>
    ''' Ignores the incoming rc value. Because case_expression is set to True just before the test,
    ''' the branch always runs: rc becomes True and a Reset is logged against the line under rule
    ''' number 90419.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case417_R90454( _
        ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As Boolean, _
        ByVal winProps As WindowInfo_WNPIE417) _
        As Boolean
        Dim case_expression As Boolean

        case_expression = True
        If case_expression Then
            rc = True
            AddHistoryLogEntryFilterRule(90419, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Reset, BomHistoryTargets.Line)

        Else
        End If
        Return rc

    End Function 'CSAssemblyPartInstructionFiltering_Case417_R90454
#End Region


#Region "R84946     Bill of Materials Window Part Instruction Filtering- If either part 75 or 76 has options injection groove (3)"

    ' Precondition
    '   contains(targetWindow.p_type.design_code, "Sliding") == true

    ' Condition
    '   (targetWindow.part.part_id == 75 
    '     AND NOT
    '     targetWindow.part.AcI755CGTO 
    '   )
    '   OR
    '     (
    '      targetWindow.part.part_id == 76 
    '      AND 
    '      NOT targetWindow.part.AcI755CGTO
    '     )
    ' 
    ' Action
    '     targetWindow.returncode = false
    '     addToHistoryLog(
    ' 
    '     "targetWindow.returncode = """ +
    '     targetWindow.returncode +
    ' 
    '     """",
    ' 
    '     targetWindow.assembly.assembly_id, 
    '     targetWindow.part_instruction.instruction_id, 
    '     targetWindow.part_instruction.part_id,
    '     -1,
    ' 
    '     Set,
    ' 
    '     Line)

    Private Function CSAssemblyPartInstructionFiltering_Case1046(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean

        ' Starts as True, so a window whose product type fails the Sliding precondition returns
        ' True without any rule or log entry.
        Dim rc As Boolean

        rc = True
        ' A fresh property object is built on each call, so cached custom conditions live only for
        ' this one evaluation.
        Dim winProps = New WindowInfo_WNPIE1046(SourceWindow)
        ' The IsNullOrEmpty guard keeps IndexOf from running on Nothing. The match is a
        ' case-insensitive substring search, so a product type such as "Horizontal sliding" passes
        ' while any type lacking the word skips the rule.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            rc = CSAssemblyPartInstructionFiltering_Case1046_R84947(SourceWindow, AssemblyID, PartID, InstructionID, rc, winProps)

        Else
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to False and logs rule 84946 as a Set on the line when the part is 75 or 76 and the
    ''' AcI755CGTO custom condition is false. Any other part, or a true condition, returns rc as
    ''' passed in.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case1046_R84947(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPIE1046) As Boolean
        Dim case_expression As Boolean

        case_expression = PartID = 75
        If case_expression Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            case_expression = Not winProps.CF_AcI755CGTO
        End If
        ' A part cannot be both 75 and 76, so this second branch only matters for part 76. Part 75
        ' with the condition true fails here on the ID check.
        If Not case_expression Then
            case_expression = PartID = 76
            If case_expression Then
                ' Both branches read the same cached flag, so CustomCondition("AcI755CGTO") runs
                ' at most once for this winProps.
                If winProps.CFNotSet_AcI755CGTO Then
                    winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI755CGTO = False
                End If
                case_expression = Not winProps.CF_AcI755CGTO
            End If
        End If
        ' For example, part 76 in a sliding window with AcI755CGTO false reaches this point with
        ' case_expression True, so rc becomes False and the log records 84946 against the
        ' InstructionID and PartID, with routing code -1.
        If case_expression Then
            rc = False
            AddHistoryLogEntryFilterRule(84946, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Line)

        Else
        End If
        Return rc

    End Function 'CSAssemblyPartInstructionFiltering_Case1046_R84947

#End Region
#Region "R80813     End R84946 true case 1055 filtering"
    ''' <summary>
    ''' Case 1055 has no part-ID or product-type test: the outcome depends only on the AcI45C1p
    ''' custom condition for the window.
    ''' </summary>
    Private Function CSAssemblyPartInstructionFiltering_Case1055(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim rc As Boolean

        rc = True
        Dim winProps = New WindowInfo_WNPIE1055(SourceWindow)
        If winProps.CFNotSet_AcI45C1p Then
            winProps.CF_AcI45C1p = CustomCondition("AcI45C1p", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI45C1p = False
        End If
        ' When the condition holds, rc becomes False and rule 80813 is logged as a Set on the
        ' line. Otherwise the initial True is returned with no log entry.
        If winProps.CF_AcI45C1p Then
            rc = False
            AddHistoryLogEntryFilterRule(80813, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Line)

        Else
        End If
        Return rc
    End Function
#End Region

#End Region

#Region " Filter Window Assembly Routing Code Codes "

    ''' <summary>
    ''' Overrides the base routing-code filter. Returns True when the window is Nothing, otherwise
    ''' the result of the per-code function for RoutingCodeID.
    ''' </summary>
    Public Overrides Function CSAssemblyRoutingCodeFiltering( _
     ByVal SourceWindow As WeltaRia.AWindow, _
     ByVal AssemblyID As Integer, _
     ByVal RoutingCodeID As Integer) _
     As Boolean
        Dim returncode As Boolean
        returncode = True


        'If there is no window, do not need more filtering
        If SourceWindow Is Nothing Then Return returncode

        ' The Case values are distinct constants, so their order here does not change which
        ' function runs. A routing code not listed falls out of the Select with returncode still
        ' True, unfiltered and unlogged.
        Select Case RoutingCodeID
            Case 7
                returncode = CSAssemblyRoutingCodeFiltering_Case7(SourceWindow, AssemblyID, RoutingCodeID)
            Case 12
                returncode = CSAssemblyRoutingCodeFiltering_Case12(SourceWindow, AssemblyID, RoutingCodeID)
            Case 15
                returncode = CSAssemblyRoutingCodeFiltering_Case15(SourceWindow, AssemblyID, RoutingCodeID)
            Case 18
                returncode = CSAssemblyRoutingCodeFiltering_Case18(SourceWindow, AssemblyID, RoutingCodeID)
            Case 48
                returncode = CSAssemblyRoutingCodeFiltering_Case48(SourceWindow, AssemblyID, RoutingCodeID)
            Case 144
                returncode = CSAssemblyRoutingCodeFiltering_Case144(SourceWindow, AssemblyID, RoutingCodeID)
            Case 146
                returncode = CSAssemblyRoutingCodeFiltering_Case146(SourceWindow, AssemblyID, RoutingCodeID)
            Case 145
                returncode = CSAssemblyRoutingCodeFiltering_Case145(SourceWindow, AssemblyID, RoutingCodeID)
            Case 143
                returncode = CSAssemblyRoutingCodeFiltering_Case143(SourceWindow, AssemblyID, RoutingCodeID)
            Case 131
                returncode = CSAssemblyRoutingCodeFiltering_Case131(SourceWindow, AssemblyID, RoutingCodeID)
            Case 133
                returncode = CSAssemblyRoutingCodeFiltering_Case133(SourceWindow, AssemblyID, RoutingCodeID)
            Case 134
                returncode = CSAssemblyRoutingCodeFiltering_Case134(SourceWindow, AssemblyID, RoutingCodeID)
            Case 136
                returncode = CSAssemblyRoutingCodeFiltering_Case136(SourceWindow, AssemblyID, RoutingCodeID)
            Case 137
                returncode = CSAssemblyRoutingCodeFiltering_Case137(SourceWindow, AssemblyID, RoutingCodeID)
            Case 124
                returncode = CSAssemblyRoutingCodeFiltering_Case124(SourceWindow, AssemblyID, RoutingCodeID)
            Case 125
                returncode = CSAssemblyRoutingCodeFiltering_Case125(SourceWindow, AssemblyID, RoutingCodeID)
            Case 128
                returncode = CSAssemblyRoutingCodeFiltering_Case128(SourceWindow, AssemblyID, RoutingCodeID)
            Case 129
                returncode = CSAssemblyRoutingCodeFiltering_Case129(SourceWindow, AssemblyID, RoutingCodeID)
            Case 127
                returncode = CSAssemblyRoutingCodeFiltering_Case127(SourceWindow, AssemblyID, RoutingCodeID)
            Case 126
                returncode = CSAssemblyRoutingCodeFiltering_Case126(SourceWindow, AssemblyID, RoutingCodeID)
            Case 116
                returncode = CSAssemblyRoutingCodeFiltering_Case116(SourceWindow, AssemblyID, RoutingCodeID)
            Case 118
                returncode = CSAssemblyRoutingCodeFiltering_Case118(SourceWindow, AssemblyID, RoutingCodeID)
            Case 119
                returncode = CSAssemblyRoutingCodeFiltering_Case119(SourceWindow, AssemblyID, RoutingCodeID)
            Case 121
                returncode = CSAssemblyRoutingCodeFiltering_Case121(SourceWindow, AssemblyID, RoutingCodeID)
            Case 120
                returncode = CSAssemblyRoutingCodeFiltering_Case120(SourceWindow, AssemblyID, RoutingCodeID)
            Case 112
                returncode = CSAssemblyRoutingCodeFiltering_Case112(SourceWindow, AssemblyID, RoutingCodeID)
            Case 113
                returncode = CSAssemblyRoutingCodeFiltering_Case113(SourceWindow, AssemblyID, RoutingCodeID)
            Case 114
                returncode = CSAssemblyRoutingCodeFiltering_Case114(SourceWindow, AssemblyID, RoutingCodeID)
            Case 115
                returncode = CSAssemblyRoutingCodeFiltering_Case115(SourceWindow, AssemblyID, RoutingCodeID)
            Case 117
                returncode = CSAssemblyRoutingCodeFiltering_Case117(SourceWindow, AssemblyID, RoutingCodeID)
            Case 111
                returncode = CSAssemblyRoutingCodeFiltering_Case111(SourceWindow, AssemblyID, RoutingCodeID)
            Case 108
                returncode = CSAssemblyRoutingCodeFiltering_Case108(SourceWindow, AssemblyID, RoutingCodeID)
            Case 109
                returncode = CSAssemblyRoutingCodeFiltering_Case109(SourceWindow, AssemblyID, RoutingCodeID)
            Case 110
                returncode = CSAssemblyRoutingCodeFiltering_Case110(SourceWindow, AssemblyID, RoutingCodeID)
            Case 106
                returncode = CSAssemblyRoutingCodeFiltering_Case106(SourceWindow, AssemblyID, RoutingCodeID)
            Case 78
                returncode = CSAssemblyRoutingCodeFiltering_Case78(SourceWindow, AssemblyID, RoutingCodeID)
            Case 80
                returncode = CSAssemblyRoutingCodeFiltering_Case80(SourceWindow, AssemblyID, RoutingCodeID)
            Case 107
                returncode = CSAssemblyRoutingCodeFiltering_Case107(SourceWindow, AssemblyID, RoutingCodeID)
            Case 105
                returncode = CSAssemblyRoutingCodeFiltering_Case105(SourceWindow, AssemblyID, RoutingCodeID)
            Case 76
                returncode = CSAssemblyRoutingCodeFiltering_Case76(SourceWindow, AssemblyID, RoutingCodeID)
            Case 87
                returncode = CSAssemblyRoutingCodeFiltering_Case87(SourceWindow, AssemblyID, RoutingCodeID)
            Case 79
                returncode = CSAssemblyRoutingCodeFiltering_Case79(SourceWindow, AssemblyID, RoutingCodeID)
            Case 95
                returncode = CSAssemblyRoutingCodeFiltering_Case95(SourceWindow, AssemblyID, RoutingCodeID)
            Case 96
                returncode = CSAssemblyRoutingCodeFiltering_Case96(SourceWindow, AssemblyID, RoutingCodeID)
            Case 101
                returncode = CSAssemblyRoutingCodeFiltering_Case101(SourceWindow, AssemblyID, RoutingCodeID)
            Case 102
                returncode = CSAssemblyRoutingCodeFiltering_Case102(SourceWindow, AssemblyID, RoutingCodeID)
            Case 74
                returncode = CSAssemblyRoutingCodeFiltering_Case74(SourceWindow, AssemblyID, RoutingCodeID)
            Case 104
                returncode = CSAssemblyRoutingCodeFiltering_Case104(SourceWindow, AssemblyID, RoutingCodeID)
            Case 75
                returncode = CSAssemblyRoutingCodeFiltering_Case75(SourceWindow, AssemblyID, RoutingCodeID)
            Case 93
                returncode = CSAssemblyRoutingCodeFiltering_Case93(SourceWindow, AssemblyID, RoutingCodeID)
            Case 94
                returncode = CSAssemblyRoutingCodeFiltering_Case94(SourceWindow, AssemblyID, RoutingCodeID)
            Case 71
                returncode = CSAssemblyRoutingCodeFiltering_Case71(SourceWindow, AssemblyID, RoutingCodeID)
            Case 73
                returncode = CSAssemblyRoutingCodeFiltering_Case73(SourceWindow, AssemblyID, RoutingCodeID)
            Case 92
                returncode = CSAssemblyRoutingCodeFiltering_Case92(SourceWindow, AssemblyID, RoutingCodeID)
            Case 72
                returncode = CSAssemblyRoutingCodeFiltering_Case72(SourceWindow, AssemblyID, RoutingCodeID)
            Case 64
                returncode = CSAssemblyRoutingCodeFiltering_Case64(SourceWindow, AssemblyID, RoutingCodeID)
            Case 85
                returncode = CSAssemblyRoutingCodeFiltering_Case85(SourceWindow, AssemblyID, RoutingCodeID)
            Case 90
                returncode = CSAssemblyRoutingCodeFiltering_Case90(SourceWindow, AssemblyID, RoutingCodeID)
            Case 37
                returncode = CSAssemblyRoutingCodeFiltering_Case37(SourceWindow, AssemblyID, RoutingCodeID)
            Case 61
                returncode = CSAssemblyRoutingCodeFiltering_Case61(SourceWindow, AssemblyID, RoutingCodeID)
            Case 56
                returncode = CSAssemblyRoutingCodeFiltering_Case56(SourceWindow, AssemblyID, RoutingCodeID)
            Case 16
                returncode = CSAssemblyRoutingCodeFiltering_Case16(SourceWindow, AssemblyID, RoutingCodeID)
            Case 24
                returncode = CSAssemblyRoutingCodeFiltering_Case24(SourceWindow, AssemblyID, RoutingCodeID)
            Case 10
                returncode = CSAssemblyRoutingCodeFiltering_Case10(SourceWindow, AssemblyID, RoutingCodeID)
            Case 58
                returncode = CSAssemblyRoutingCodeFiltering_Case58(SourceWindow, AssemblyID, RoutingCodeID)
            Case 17
                returncode = CSAssemblyRoutingCodeFiltering_Case17(SourceWindow, AssemblyID, RoutingCodeID)
            Case 60
                returncode = CSAssemblyRoutingCodeFiltering_Case60(SourceWindow, AssemblyID, RoutingCodeID)
            Case 57
                returncode = CSAssemblyRoutingCodeFiltering_Case57(SourceWindow, AssemblyID, RoutingCodeID)
            Case 51
                returncode = CSAssemblyRoutingCodeFiltering_Case51(SourceWindow, AssemblyID, RoutingCodeID)
            Case 9
                returncode = CSAssemblyRoutingCodeFiltering_Case9(SourceWindow, AssemblyID, RoutingCodeID)
            Case 33
                returncode = CSAssemblyRoutingCodeFiltering_Case33(SourceWindow, AssemblyID, RoutingCodeID)
            Case 8
                returncode = CSAssemblyRoutingCodeFiltering_Case8(SourceWindow, AssemblyID, RoutingCodeID)
        End Select

        ' Holds the selected case function's result, or the initial True when no case matched.
        Return returncode

    End Function 'CSAssemblyRoutingCodeFiltering

    ''' <summary>
    ''' Applies the routing-code 7 rules in a fixed sequence: 62465, 62472, 58526, then R73148 for
    ''' some base product types, then 73082. Each may overwrite rc, so a later rule overrides an
    ''' earlier one, and reordering them changes results.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case7( _
        ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal AssemblyID As Integer, _
        ByVal RoutingCodeID As Integer) _
        As Boolean

        Dim rc As Boolean
        rc = True

        ' Built once here and passed to R73148, so conditions cached by the custom-condition
        ' checks below are visible to that rule.
        Dim winProps = New WindowInfo_WNRCE7(SourceWindow)
        ' The branches test distinct assembly IDs (18, 36, 37, 38), so at most one can fire. Each
        ' sets rc False under rule 62465 when the door-panel glazing answer is none of the four
        ' listed values. For example, assembly 36 with an answer outside those four gives False.
        If AssemblyID = 18 _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Georgian Grills" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Rectangular Grills" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Mini-Blinds, Raise/Lower and Tilt, Low E" Then
            rc = False
            AddHistoryLogEntryFilterRule(62465, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Set, BomHistoryTargets.Routing)

        ElseIf AssemblyID = 36 _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Mini-Blinds, Raise/Lower and Tilt, Low E" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Georgian Grills" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Rectangular Grills" Then
            rc = False
            AddHistoryLogEntryFilterRule(62465, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Set, BomHistoryTargets.Routing)

        ElseIf AssemblyID = 37 _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Mini-Blinds, Raise/Lower and Tilt, Low E" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Georgian Grills" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Rectangular Grills" Then
            rc = False
            AddHistoryLogEntryFilterRule(62465, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Set, BomHistoryTargets.Routing)

        ElseIf AssemblyID = 38 _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Mini-Blinds, Raise/Lower and Tilt, Low E" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Georgian Grills" _
         AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Rectangular Grills" Then
            rc = False
            AddHistoryLogEntryFilterRule(62465, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Set, BomHistoryTargets.Routing)

        End If

        ' In Visual Basic AndAlso binds tighter than OrElse, so this reads as four (assembly AND
        ' Mini-Blinds) pairs joined by OR. Mini-Blinds was excluded from rule 62465 above, so for
        ' these assemblies rc is still True here, and rule 62472 records a Reset on the routing.
        If AssemblyID = 18 AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" _
        OrElse AssemblyID = 36 AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" _
        OrElse AssemblyID = 37 AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" _
        OrElse AssemblyID = 38 AndAlso winProps.QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" Then
            rc = True
            AddHistoryLogEntryFilterRule(62472, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Reset, BomHistoryTargets.Routing)

        End If


        ' HasPaintedParts is evaluated first, and IsAnyWindowStained only when no parts are
        ' painted. rc becomes False under 58526 only when both conditions are false, which can
        ' override the True just set by 62472.
        If winProps.CFNotSet_HasPaintedParts Then
            winProps.CF_HasPaintedParts = CustomCondition("HasPaintedParts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_HasPaintedParts = False
        End If
        If Not winProps.CF_HasPaintedParts Then
            If winProps.CFNotSet_IsAnyWindowStained Then
                winProps.CF_IsAnyWindowStained = CustomCondition("IsAnyWindowStained", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_IsAnyWindowStained = False
            End If
            If Not winProps.CF_IsAnyWindowStained Then
                rc = False
                AddHistoryLogEntryFilterRule(58526, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Set, BomHistoryTargets.Routing)

            End If
        End If

        ' Only windows whose base product type is EPS, Prestique or ThermaStar_Contract go through
        ' R73148. It receives the current rc and returns the value the later rule starts from.
        Select Case winProps.iBasePType
            Case ProductTypes.EPS, _
                 ProductTypes.Prestique, _
                 ProductTypes.ThermaStar_Contract

                rc = CSAssemblyRoutingCodeFiltering_Case7_R73148(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End Select

        ' Runs after R73148, so for assemblies 126 to 129 with unit type "Frame Extensions" the
        ' result is always False under rule 73082, whatever earlier rules decided.
        If AssemblyID = 126 AndAlso winProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions" _
        OrElse AssemblyID = 127 AndAlso winProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions" _
        OrElse AssemblyID = 128 AndAlso winProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions" _
        OrElse AssemblyID = 129 AndAlso winProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions" Then
            rc = False

            AddHistoryLogEntryFilterRule(73082, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Set, BomHistoryTargets.Routing)

        End If

        ' The value left by the last rule that wrote rc. For example, assembly 18 with "Elevation
        ' Vent", painted parts present and a product type outside the three listed returns the
        ' initial True.
        Return rc

    End Function 'CSAssemblyRoutingCodeFiltering_Case7

#End Region

End Class 'GeneratedScript_BillOfMaterials
