' Decides, case by case, whether an assembly instruction stays in a window's bill of materials.
' Each function wraps the source window in its own WindowInfo_WNAIE object and reads answers,
' product type, series or custom conditions from it. The result starts as True. When a rule
' matches, the function sets it to False and calls AddHistoryLogEntryFilterRule with that rule's
' number, the assembly and instruction IDs and a Delete action on the Assembly and
' AssemblyInstruction targets. Rules inside one function are checked independently, so several can
' fire and log, and nothing sets the result back to True.
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports WeltaRia
Imports WeltaRia.ORDER140
Imports WeltaRia.PKLibrary.BillOfMaterialComponents
Imports WeltaRia.PKLibrary.BillOfMaterialComponents.clsPart

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Shared Members"

    ''' <summary>
    ''' Returns False when any of three independent rules matches. The first rule fires only when
    ''' both custom conditions A11I517C3 and A11I517C4 are false. The second fires on the "Box to
    ''' Box - Modular" mulling answer. The third fires when the product type text contains
    ''' "Sliding". When no rule matches, the starting value True is returned.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case482(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        ' The With block gives every rule below access to the same wrapper object, so values
        ' cached on it during this call are reused by later checks in the same call.
        With New WindowInfo_WNAIE482(SourceWindow)
            ' The CFNotSet flag tells whether the cached CF value has been filled yet.
            ' CustomCondition is called at most once for this wrapper and is then read from CF,
            ' and the flag is cleared only after the value has been stored.
            If .CFNotSet_A11I517C3 Then
                .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C3 = False
            End If
            ' A11I517C4 is evaluated only when A11I517C3 is false. If C3 is true, the whole nested
            ' rule is skipped and CustomCondition is never called for C4. For example, with C3
            ' false and C4 false the rule fires and logs 28399; with C3 false and C4 true nothing
            ' happens.
            If Not (.CF_A11I517C3) Then
                If .CFNotSet_A11I517C4 Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                If Not (.CF_A11I517C4) Then
                    CSAssemblyInstructionFiltering = False
                    ' The result is set to False before the log call, so the entry records the
                    ' outcome False together with the rule number. The two -1 arguments fill
                    ' positions that this instruction-level rule does not use.
                    AddHistoryLogEntryFilterRule(28399, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
                End If
            End If
            ' This rule runs whether or not the custom-condition rule fired. An instruction
            ' matching both rules therefore produces two history entries, 28399 and 42618, and
            ' still returns False.
            If .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(42618, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
            ' The IsNullOrEmpty guard keeps IndexOf from being called on Nothing. The match is a
            ' case-insensitive substring test, so any product type text containing "sliding" in
            ' any casing anywhere fires rule 53181.
            If Not (String.IsNullOrEmpty(.sPType)) AndAlso .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(53181, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        ' False if at least one rule fired, otherwise True. Callers cannot tell from the return
        ' value which rule fired, only from the logged entries.
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Has the same three rules as Case482 except that the first depends on A11I517C4 alone, with
    ''' no A11I517C3 gate. It logs under its own rule numbers, 28410, 42621 and 53182.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case483(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE483(SourceWindow)
            ' The C4 value is cached on this function's own wrapper type, so it is fetched once
            ' here, independently of Case482.
            If .CFNotSet_A11I517C4 Then
                .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C4 = False
            End If
            If Not (.CF_A11I517C4) Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(28410, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
            If .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(42621, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
            ' Uses the same null-guarded, case-insensitive "Sliding" substring test as Case482,
            ' with its own rule number.
            If Not (String.IsNullOrEmpty(.sPType)) AndAlso .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(53182, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Keeps the instruction only when the bottom prep answer is exactly "Yes".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case738(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE738(SourceWindow)
            ' Any other value fires the rule. In Visual Basic string comparison an unanswered
            ' value of Nothing compares as an empty string, so it also differs from "Yes" and the
            ' instruction is filtered.
            If .QV2_Frame_PrepforBMBottomAnswer <> "Yes" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(66504, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Follows the same single-answer pattern as Case738, but tests the left prep answer and logs
    ''' rule 66505.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case735(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE735(SourceWindow)
            If .QV2_Frame_PrepforBMLeftAnswer <> "Yes" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(66505, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Follows the same single-answer pattern, testing the right prep answer and logging rule
    ''' 66506.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case736(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE736(SourceWindow)
            If .QV2_Frame_PrepforBMRightAnswer <> "Yes" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(66506, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Follows the same single-answer pattern, testing the top prep answer and logging rule 66507.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case737(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE737(SourceWindow)
            If .QV2_Frame_PrepforBMTopAnswer <> "Yes" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(66507, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    Private Function CSAssemblyInstructionFiltering_Case523(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE523(SourceWindow)
            ' Filters on a single series number. For example, a window with iSeriesID 20 returns
            ' False and logs 70668, and every other series keeps the instruction.
            If .iSeriesID = 20 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(70668, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Returns False through one combined rule, 75964, built from door glass answers for product
    ''' types other than TempLiteDoor and from sidelite glass answers for TempLiteDoor.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case998(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE998(SourceWindow)
            ' AndAlso binds tighter than OrElse, so the condition is four alternatives. For
            ' product types other than TempLiteDoor, it fires when the door glass family is not
            ' "Standard Complete Line", or when it is, the method is "Double Sealed Unit" and the
            ' type is not "Custom Door Glass". TempLiteDoor uses the same shape with the sidelite
            ' answers. The sidelite literal is compared exactly, trailing space included. For
            ' example, a non-TempLiteDoor with family "Standard Complete Line", method "Double
            ' Sealed Unit" and type "Custom Door Glass" fails every alternative and is kept.
            If .iBasePType <> ProductTypes.TempLiteDoor AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" OrElse .iBasePType <> ProductTypes.TempLiteDoor AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso .QV3_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso .QV4_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass" OrElse .iBasePType = ProductTypes.TempLiteDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line" OrElse .iBasePType = ProductTypes.TempLiteDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso .QV7_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso .QV8_SidelitePanel_SideliteStandardGlazingTypeAnswer <> "Custom Sidelite Glass " Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(75964, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Logs under rule 75965 instead of 75964 but otherwise decides the same way as Case998.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case999(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE999(SourceWindow)
            ' These are the same four alternatives as Case998, with the first two swapped. Because
            ' OrElse only picks which alternatives get tested, the same answers give the same
            ' result here as in Case998.
            If .iBasePType <> ProductTypes.TempLiteDoor AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso .QV3_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso .QV4_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass" OrElse .iBasePType <> ProductTypes.TempLiteDoor AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" OrElse .iBasePType = ProductTypes.TempLiteDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line" OrElse .iBasePType = ProductTypes.TempLiteDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso .QV7_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso .QV8_SidelitePanel_SideliteStandardGlazingTypeAnswer <> "Custom Sidelite Glass " Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(75965, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    Private Function CSAssemblyInstructionFiltering_Case732(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE732(SourceWindow)
            ' Keeps the instruction only when the QC-by-manager answer is exactly "Yes". Any other
            ' answer, including an empty one, logs rule 66083.
            If .QV2_UnitType_QCByManagerAnswer <> "Yes" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(66083, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    Private Function CSAssemblyInstructionFiltering_Case1125(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE1125(SourceWindow)

            ' TempLiteDoor products are always filtered. For them the main-unit condition below is
            ' never checked.
            Dim bApplyFilter As Boolean = (.iPType = ProductTypes.TempLiteDoor)
            ' For Interlocks the outcome depends on the main-unit custom condition. Every other
            ' product type leaves bApplyFilter False and keeps the instruction.
            If Not bApplyFilter AndAlso .iPType = ProductTypes.Interlocks Then
                If .CFNotSet_IsThisWindowTheMainUnit Then
                    ' This is evaluated only on the Interlocks path and cached on the wrapper, so
                    ' other product types never call CustomCondition here.
                    .CF_IsThisWindowTheMainUnit = CustomCondition("IsThisWindowTheMainUnit", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsThisWindowTheMainUnit = False
                End If
                ' The rule inverts the condition, so an Interlocks window that is the main unit
                ' keeps the instruction. One that is not the main unit is filtered and logs 88363.
                bApplyFilter = Not .CF_IsThisWindowTheMainUnit
            End If
            If bApplyFilter Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(88363, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Has two independent rules: branding "Standard" logs 42830, and series 20 logs 70669. A
    ''' window matching both logs both entries and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case413(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE413(SourceWindow)
            If .QV2_UnitType_ProductBrandingAnswer = "Standard" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(42830, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
            ' This check runs even when the branding rule already fired, which is why both history
            ' entries can appear for one call.
            If .iSeriesID = 20 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(70669, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Repeats Case413's branding and series 20 rules on its own wrapper type, logging 42831 and
    ''' 70670 instead.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case492(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE492(SourceWindow)
            If .QV2_UnitType_ProductBrandingAnswer = "Standard" Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(42831, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
            If .iSeriesID = 20 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(70670, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Filters series 1 and 18 and keeps every other series, logging rule 68905 when it fires.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case821(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE821(SourceWindow)
            ' Because OrElse stops at the first true test, a series 1 window never reads the
            ' second comparison. The outcome is the same in either order.
            If .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(68905, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Applies the same series 1 or 18 test as Case821, written in the other order, and logs rule
    ''' 68906.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case819(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE819(SourceWindow)
            If .iSeriesID = 18 OrElse .iSeriesID = 1 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(68906, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Applies the same series 18 or 1 test and logs rule 68907 when it fires.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case820(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE820(SourceWindow)
            If .iSeriesID = 18 OrElse .iSeriesID = 1 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(68907, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Applies the same series 18 or 1 test and logs rule 68908 when it fires.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case822(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE822(SourceWindow)
            If .iSeriesID = 18 OrElse .iSeriesID = 1 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(68908, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function

    ''' <summary>
    ''' Applies the same series 18 or 1 test and logs rule 68909 when it fires. Otherwise it returns
    ''' True unchanged.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case823(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        '******************Custom Code for filtering Assembly Instructions*********************
        Dim CSAssemblyInstructionFiltering As Boolean = True
        With New WindowInfo_WNAIE823(SourceWindow)
            If .iSeriesID = 18 OrElse .iSeriesID = 1 Then
                CSAssemblyInstructionFiltering = False
                AddHistoryLogEntryFilterRule(68909, CSAssemblyInstructionFiltering, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Delete, BomHistoryTargets.Assembly Or BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return CSAssemblyInstructionFiltering
        '******************End Custom Code for filtering Assembly Instructions*********************
    End Function
#End Region


End Class
