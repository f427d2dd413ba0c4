' Decides, for several window assembly cases, whether an assembly keeps a True filter result, with
' one private function per case that returns True unless a rule sets it False. Each function wraps
' the source window in its case's WindowInfo type and walks a chain of named custom exclusion
' conditions through CustomCondition. It then applies a product-type and panel-style rule read
' from the same wrapper. Condition answers are written back into the wrapper's CF_ fields and the
' matching CFNotSet_ flag is cleared, so a stored answer is reused instead of calling
' CustomCondition again. Each rule that sets the result False records a history entry through
' AddHistoryLogEntryFilterRule under its own rule number.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports PK = WeltaRia.PKLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PK.NonCS_BillOfMaterials


#Region " Assembly Filter Regions "

#Region " Windows "

    
    ''' <summary>
    ''' Case 97 starts its condition chain at A11I596C2 and runs through A11I596C4. Rule numbers
    ''' 48581 (chain) and 57264 (panel style) show in the history log which check set the result
    ''' False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case97(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Serves as the return value. It begins True and the two rules below can only lower it to
        ' False, never raise it back, so the result is True only when neither rule fires.
        Dim AssemblyFilter As Boolean = True
        ' Keeps its default False until the chain assigns it. It ends True only if every custom
        ' condition in the chain answered False.
        Dim FilterCondition As Boolean

        'Window - SourceWindow 
        With New WindowInfo_WNAE97(SourceWindow)

            ' CustomCondition runs only while the flag says no answer is stored. The answer is
            ' then kept in CF_A11I596C2 and the flag cleared, so a later read of this condition
            ' through the same wrapper skips the call.
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ' Negated because these are exclusion conditions. A True answer means the exclusion
            ' applies, which makes FilterCondition False and stops the chain.
            FilterCondition = Not .CF_A11I596C2
            ' Short-circuits: once an earlier condition answers True, the later conditions are
            ' neither evaluated nor stored in the wrapper.
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' Reached with True only when C2, C3 and C4 all answered False. Each step then yields
            ' Not False = True, and the result drops to False.
            If FilterCondition Then
                AssemblyFilter = False
                ' Logs rule 48581. AssemblyFilter has just become False, so the text passed is
                ' "False". The three -1 arguments are the same in every call in this file.
                AddHistoryLogEntryFilterRule(48581, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' Only QV4 matters for a window, only QV2 for anything else. Window with QV4
            ' "Executive Panel": Not(True) OrElse False, so no change. Window with another QV4:
            ' the right-hand term is True. Non-window with QV2 "Executive Panel": Not(True) OrElse
            ' False, so no change. Any other QV2 fires the rule.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Runs whatever the chain decided, so one call can log both 48581 and 57264 when
                ' both rules fire.
                AddHistoryLogEntryFilterRule(57264, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        ' True only if neither the custom-condition chain nor the panel-style rule changed it.
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Same checks as Case 97, but built on WindowInfo_WNAE98 and logged as rules 48584 and 57265.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case98(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean

        'Window - SourceWindow 
        With New WindowInfo_WNAE98(SourceWindow)

            ' The answer is cached on this case's own wrapper type, so it is separate from the
            ' fields of the other WindowInfo types in this file.
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ' If C2 applies, FilterCondition is False here and both nested blocks below are
            ' skipped.
            FilterCondition = Not .CF_A11I596C2
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            ' Entered only when C2 did not apply. C4 is asked only if C3 also did not apply.
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' True here means no exclusion condition in the C2 to C4 chain applied.
            If FilterCondition Then
                AssemblyFilter = False
                ' Rule 48584 marks the chain rejection for case 98.
                AddHistoryLogEntryFilterRule(48584, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' Same expression as the other cases. For example, a window whose QV4 is empty is not
            ' "Executive Panel", so the rule fires.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Logged separately from 48584, so the history can hold one or both rule numbers
                ' for a single assembly.
                AddHistoryLogEntryFilterRule(57265, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        ' False if either rule fired, otherwise the initial True.
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 99 uses WindowInfo_WNAE99 and the C2 to C4 chain. It logs rules 48587 and 57266.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case99(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean
        
        'Window - SourceWindow 
        With New WindowInfo_WNAE99(SourceWindow)

            ' The condition name passed to CustomCondition matches the field suffix, so each
            ' cached field holds the answer for that same name.
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            FilterCondition = Not .CF_A11I596C2
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            ' Last link of the chain. Its answer alone decides FilterCondition when C2 and C3 both
            ' answered False.
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' For example, C2 False, C3 False, C4 True leaves FilterCondition False, and the
            ' result stays True at this point.
            If FilterCondition Then
                AssemblyFilter = False
                ' Logs rule 48587 with the text "False", the value AssemblyFilter has just taken.
                AddHistoryLogEntryFilterRule(48587, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' A non-window passes this rule only when QV2 equals "Executive Panel" exactly as
            ' written here. QV4 is not read for non-windows.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57266 is the panel-style rejection for case 99.
                AddHistoryLogEntryFilterRule(57266, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        ' Returned after the With block ends, so the wrapper is no longer referenced by this
        ' function.
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 100 repeats the C2 to C4 chain on WindowInfo_WNAE100. It logs rules 48590 and 57267.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case100(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean

        'Window - SourceWindow 
        With New WindowInfo_WNAE100(SourceWindow)

            ' A flag already False (answer stored) skips the call, and the stored CF_A11I596C2
            ' value is used as is.
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            FilterCondition = Not .CF_A11I596C2
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            ' The chain is an AND of negations: FilterCondition = Not C2 AndAlso Not C3 AndAlso
            ' Not C4, evaluated left to right.
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' Sets the result False only when no listed exclusion applied.
            If FilterCondition Then
                AssemblyFilter = False
                ' Rule 48590 identifies the chain check for case 100.
                AddHistoryLogEntryFilterRule(48590, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' A window with QV4 "Executive Panel" keeps its result here even if QV2 holds another
            ' value, because QV2 is only read for non-windows.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57267 is logged only when the panel-style test fires.
                AddHistoryLogEntryFilterRule(57267, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        ' True only when both checks left it untouched.
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 101 starts its chain at A11I596C3, so C2 is never asked here. It logs rules 48593 and
    ''' 57268.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case101(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean

        'Window - SourceWindow 
        With New WindowInfo_WNAE101(SourceWindow)

            ' First link of this shorter chain. Its flag and field work the same way as in the
            ' longer chains.
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ' If C3 applies, FilterCondition is False and C4 is not evaluated.
            FilterCondition = Not .CF_A11I596C3
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' True only when both C3 and C4 answered False.
            If FilterCondition Then
                AssemblyFilter = False
                ' Rule 48593 marks the two-condition chain rejection for case 101.
                AddHistoryLogEntryFilterRule(48593, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' The same panel-style expression as in the three-condition cases, so it is unaffected
            ' by the shorter chain.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57268 marks the panel-style rejection for case 101.
                AddHistoryLogEntryFilterRule(57268, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        ' False if the C3/C4 chain or the panel-style rule fired.
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 102 checks only C3 and C4 on WindowInfo_WNAE102. It logs rules 48598 and 57269.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case102(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean
        
        'Window - SourceWindow 
        With New WindowInfo_WNAE102(SourceWindow)

            ' Caches the C3 answer on this wrapper and clears the flag once it has been computed.
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            FilterCondition = Not .CF_A11I596C3
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' For example, C3 False and C4 False give True, and the result becomes False.
            If FilterCondition Then
                AssemblyFilter = False
                ' Logs rule 48598 with the text "False".
                AddHistoryLogEntryFilterRule(48598, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' For a non-window, QV2 "Executive Panel" leaves the result unchanged, and any other
            ' QV2 sets it False.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57269 records the panel-style rejection for case 102.
                AddHistoryLogEntryFilterRule(57269, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 84 runs the longest chain, A11I596C1 through A11I596C4, on WindowInfo_WNAE84. It logs
    ''' rules 48559 and 57258.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case84(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean

        'Window - SourceWindow 
        With New WindowInfo_WNAE84(SourceWindow)

            ' C1 is asked first, and only in the four-condition cases. A True answer here skips
            ' C2, C3 and C4 entirely.
            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            ' FilterCondition starts from Not C1 and each later link can only turn it from True to
            ' False.
            FilterCondition = Not .CF_A11I596C1
            If FilterCondition Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                FilterCondition = Not .CF_A11I596C2
            End If
            ' Reached only if neither C1 nor C2 applied.
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            ' Final link. For example, C1 to C3 False with C4 True leaves FilterCondition False.
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' True only when all four conditions answered False.
            If FilterCondition Then
                AssemblyFilter = False
                ' Rule 48559 marks the four-condition chain rejection for case 84.
                AddHistoryLogEntryFilterRule(48559, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' Applied after the chain regardless of its outcome, so both rules can log for the
            ' same assembly.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57258 records the panel-style rejection for case 84.
                AddHistoryLogEntryFilterRule(57258, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        ' True only if neither the four-condition chain nor the panel-style rule fired.
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 85 mirrors case 84 on WindowInfo_WNAE85. It logs rules 48563 and 57259.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case85(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean
        
        'Window - SourceWindow 
        With New WindowInfo_WNAE85(SourceWindow)

            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            FilterCondition = Not .CF_A11I596C1
            If FilterCondition Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                FilterCondition = Not .CF_A11I596C2
            End If
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' Requires C1, C2, C3 and C4 all to answer False.
            If FilterCondition Then
                AssemblyFilter = False
                ' Rule 48563 marks the chain rejection for case 85.
                AddHistoryLogEntryFilterRule(48563, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' A window with QV4 "Executive Panel" leaves the result unchanged. A window with any
            ' other QV4 sets it False.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57259 records the panel-style rejection for case 85.
                AddHistoryLogEntryFilterRule(57259, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 86 mirrors case 84 on WindowInfo_WNAE86. It logs rules 48567 and 57260.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case86(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean
        
        'Window - SourceWindow 
        With New WindowInfo_WNAE86(SourceWindow)

            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            FilterCondition = Not .CF_A11I596C1
            If FilterCondition Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                FilterCondition = Not .CF_A11I596C2
            End If
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' Reached True only when no condition from C1 to C4 applied.
            If FilterCondition Then
                AssemblyFilter = False
                ' Rule 48567 marks the chain rejection for case 86.
                AddHistoryLogEntryFilterRule(48567, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' Only one of QV2 or QV4 is compared, chosen by whether iPType is Window.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57260 records the panel-style rejection for case 86.
                AddHistoryLogEntryFilterRule(57260, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        Return AssemblyFilter
    End Function

    
    ''' <summary>
    ''' Case 87 mirrors case 84 on WindowInfo_WNAE87. It logs rules 48571 and 57261.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case87(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim AssemblyFilter As Boolean = True
        Dim FilterCondition As Boolean
        
        'Window - SourceWindow 
        With New WindowInfo_WNAE87(SourceWindow)

            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            FilterCondition = Not .CF_A11I596C1
            If FilterCondition Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                FilterCondition = Not .CF_A11I596C2
            End If
            If FilterCondition Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                FilterCondition = Not .CF_A11I596C3
            End If
            If FilterCondition Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New PK.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                FilterCondition = Not .CF_A11I596C4
            End If

            ' True only when C1 to C4 all answered False.
            If FilterCondition Then
                AssemblyFilter = False
                ' Rule 48571 marks the chain rejection for case 87.
                AddHistoryLogEntryFilterRule(48571, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If


            ' A non-window whose QV2 is anything but "Executive Panel" sets the result False here.
            If _
               Not (.iPType = ProductTypes.Window OrElse _
               .QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse _
                (.iPType = ProductTypes.Window AndAlso _
                    .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") _
            Then
                AssemblyFilter = False
                ' Rule 57261 records the panel-style rejection for case 87.
                AddHistoryLogEntryFilterRule(57261, (CType(AssemblyFilter, String)), AssemblyID, -1, -1, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.BomFiltering, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Windows)
            End If

        End With
        ' False if either the chain or the panel-style rule fired, otherwise the initial True.
        Return AssemblyFilter
    End Function


#End Region

#End Region
End Class
