Imports WeltaRia
Imports ZALDETIA.BomFunctionInterface
Imports [Interface].BomGeneralInterface
Imports [Interface].BomInterface
Imports [Interface].AnchorOptionsInterface
Imports [Interface].BoltOptionsInterface
Imports [Interface].BoringMachineCutOutsInterface
Imports [Interface].CommonDimensionsInterface
Imports [Interface].DoorHeadAttributeInterface
Imports [Interface].DoorHeadLiteCutOutsInterface
Imports [Interface].DoorPanelCutOutsInterface
Imports [Interface].ElevationRevealAttributeInterface
Imports [Interface].EndambCutOutsInterface
Imports [Interface].FilteringAttributeInterface
Imports [Interface].FrameProfileAttributeInterface
Imports [Interface].GlassOptionsInterface
Imports [Interface].HandHingeCutOutsInterface
Imports [Interface].JambAttributeInterface
Imports [Interface].LabelOptionsInterface
Imports [Interface].MachineCutOutsInterface
Imports [Interface].MiteredClipsInterface
Imports [Interface].QuestionBOMVersion2Interface
Imports [Interface].RevealCutOutsInterface
Imports [Interface].ShoeAttributeInterface
Imports [Interface].SillCutOutsInterface
Imports [Interface].SillLiteAttributeInterface
Imports [Interface].WindowPanelCutOutsInterface
Imports System.Convert

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "GeneratedScript_AssemblyFiltering"
    ''' <summary>
    ''' Returns True to keep the assembly in the bill of materials and False to drop it. Three
    ''' independent rules run in turn. Any one that fires drops the assembly, and no later rule
    ''' can bring it back.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case245(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Starts as keep. Only the rule blocks below write this flag, and they only ever write
        ' False. The result is therefore False exactly when at least one rule fired.
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        ' The wrapper is built fresh on every call and reads its answers from the window
        ' passed in. Each case constructs its own wrapper type, so the answers are read per
        ' case.
        With New WindowInfo_WNAE245(objectWindow)
            ' This line assigns rather than combines, so it must stay the first test of each
            ' rule. If it used OrElse, a True left over from an earlier rule would make this
            ' rule fire as well.
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            ' "Unanswered" is listed here on purpose, so a panel whose glass family was never
            ' chosen is dropped rather than kept.
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            ' The rules are not chained with ElseIf. An assembly that fails several rules
            ' writes one history entry per rule, in the order glass family, glass quantity,
            ' unit type. The flag passed to the log call is always False at this point. Each
            ' call in this region passes a different first number, so a log entry shows which
            ' rule and which case removed the assembly.
            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80673, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' The answer is compared as text, so only the exact strings listed match. For
            ' example, an answer of "3" drops this assembly, but "4" or any unlisted text
            ' keeps it as far as this rule is concerned.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "3")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80690, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' This rule is a negation: it fires for every unit type except the three listed.
            ' An empty or "Unanswered" answer therefore drops the assembly. A value of Nothing
            ' compares equal to an empty string here, so it drops the assembly too.
            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            ' The two rules above name the answers that remove the assembly, but this one
            ' names the answers that keep it. A new unit type must be added to the list above,
            ' or every assembly is dropped for it.
            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81225, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        ' False means at least one history entry was written for this assembly during this
        ' call.
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules as Case245, with its own rule numbers. Here the glass quantity rule
    ''' drops the assembly on any answer from "1" to "4".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case246(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        With New WindowInfo_WNAE246(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80674, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Plain assignment again, so the glass family result above does not carry into
            ' this rule.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "3")
            ' With "4" included, an answer of "5" or anything unlisted is the only way through
            ' this rule.
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "4")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80693, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Same negated test as in every case. Only "Complete Unit", "Slab Only" and "Glass
            ' Only" keep the assembly.
            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81226, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules, but here the glass quantity rule drops only on "1". An answer of "2",
    ''' "3" or "4" keeps this assembly while it would drop Case246.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case247(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        With New WindowInfo_WNAE247(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80675, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' A single value. If a value is added, keep this first line as a plain assignment
            ' and add the rest with OrElse.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80685, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Runs even when an earlier rule already dropped the assembly, so its log entry
            ' can follow the earlier ones.
            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81232, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules. The glass quantity rule drops on "1" or "2", so "3" or higher keeps
    ''' the assembly.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case248(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        With New WindowInfo_WNAE248(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80676, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Only the quantity values listed here differ between cases. The glass family and
            ' unit type lists are the same in every case.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80688, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81233, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules. The glass quantity rule drops on "1" to "3", like Case245 and Case241.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case249(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        With New WindowInfo_WNAE249(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80677, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' For example, an answer of "3" drops this assembly, while "4" keeps it.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "3")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80691, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81234, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules. The glass quantity rule drops on "1" to "4", like Case246.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case250(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        With New WindowInfo_WNAE250(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80678, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Plain assignment here resets the result from the glass family rule before the
            ' quantity tests.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "3")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "4")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80694, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81235, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules. The glass quantity rule drops only on "1", like Case247.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case239(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        ' A wrapper built over the same window as the other cases, but of this case's own
        ' type.
        With New WindowInfo_WNAE239(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80667, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' One value only, so any quantity other than "1" passes this rule.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80683, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81214, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules. The glass quantity rule drops on "1" or "2", like Case248.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case240(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        With New WindowInfo_WNAE240(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80668, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' For example, "2" drops this assembly, while "3" keeps it.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80686, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81215, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        Return boolFiltering
    End Function
    ''' <summary>
    ''' Same three rules. The glass quantity rule drops on "1" to "3", like Case245 and Case249.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case241(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim boolFiltering As Boolean = True
        Dim objectWindow As AWindow = SourceWindow
        Dim returnVal As Boolean
        With New WindowInfo_WNAE241(objectWindow)
            returnVal = (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding")
            returnVal = returnVal OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80669, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Compared as whole strings, so the listed quantities must match the stored answer
            ' exactly.
            returnVal = (.QV3_DoorPanel_GlassQuantityAnswer = "1")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2")
            returnVal = returnVal OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "3")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(80689, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            returnVal = Not (.QV5_UnitType_UnitTypeAnswer = "Complete Unit")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Slab Only")
            returnVal = returnVal AndAlso Not (.QV5_UnitType_UnitTypeAnswer = "Glass Only")

            If returnVal Then
                'Set flag to not add this one
                boolFiltering = False
                'Insert previously commented out entry to history log here: 
                AddHistoryLogEntryFilterRule(81216, boolFiltering, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Filtered, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If
        End With
        ' True only when none of the three rules fired and no history entry was written.
        Return boolFiltering
    End Function
#End Region ' GeneratedScript_AssemblyFiltering
End Class
