' Decides, for each assembly and instruction pair, whether an instruction stays in a bill of
' materials. Each case number has its own private function, which starts from True and runs its
' rules in a fixed order, so a later rule that fires overwrites an earlier result. Each function
' wraps the source window in its own window-info object and reads frame answers, product types or
' named custom conditions from it. A custom condition is fetched through CustomCondition and kept
' on the wrapper behind a not-set flag. Every rule that fires passes its rule number, the new
' result and both IDs to AddHistoryLogEntryFilterRule.
#Region "Imports statements"
Option Strict Off
Imports System
Imports WeltaRia
Imports ZALDETIA.Services
Imports ZALDETIA.DataServices
Imports System.Drawing
Imports System.Windows.Forms
Imports ZALDETIA.Services.ScriptStructures
Imports ZALDETIA.DataStructures
Imports ZALDETIA.Services.UserInterface
#End Region
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Generated Code by Program"
#Region "Assembly InstructionFiltering"
    ''' <summary>
    ''' Runs five steps in order and returns what the last firing step set. Example: AssemblyID 49,
    ''' frame answer "Wood Inside", A11I517C1 false and A11I483Cas false. True becomes False at rule
    ''' 20793, then True at rule 25619, then the chain matches 49 and rule 72678 sets False, which
    ''' is returned. For AssemblyID 138 the final step returns True whatever came before.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case266(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' The first step always fires, so this starting True is always overwritten before the
        ' return.
        Dim _ReturnValue As Boolean = True
        ' Every member access written with a leading dot inside this block reads or writes this
        ' wrapper built from SourceWindow.
        With New WindowInfo_WNAIE266(SourceWindow)
            ' The condition is constant, so every call first removes the instruction and logs rule
            ' 20793. The later steps can only restore it or remove it again.
            If True Then
                _ReturnValue = False
                ' The logged value is the result right after this step, not the final result, so
                ' one call can log several entries with opposite values.
                AddHistoryLogEntryFilterRule( _
                    20793, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
            ' CustomCondition is called only while the not-set flag is true, and the flag is
            ' cleared straight after. Any later read on the same wrapper reuses the stored
            ' Boolean.
            If .CFNotSet_A11I517C1 Then
                .CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C1 = False
            End If
            ' Re-adds the instruction when A11I517C1 is false, which undoes the unconditional
            ' removal above. When it is true the instruction stays removed unless AssemblyID is
            ' 138.
            If Not .CF_A11I517C1 Then
                _ReturnValue = True
                AddHistoryLogEntryFilterRule( _
                    25619, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.AddInstruction, _
                    BomHistoryTargets.Component)
            End If
            ' Each link of the case chain tests one AssemblyID together with an interior frame
            ' answer of exactly "Wood Inside". Only a link whose ID and answer match asks its
            ' custom condition. AssemblyID 29 asks A11I481Cas, 48 asks A11I482Cas, and 49, 164,
            ' 165 and 166 share A11I483Cas.
            Dim _CaseCondition As Boolean = (AssemblyID = 29 AndAlso . _
                QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside")
            If _CaseCondition Then
                If .CFNotSet_A11I481Cas Then
                    .CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I481Cas = False
                End If
                ' The link counts as a hit only when its custom condition is false. A true
                ' condition sets _CaseCondition back to False, and because the later links test
                ' other IDs, nothing else in the chain can match for AssemblyID 29.
                _CaseCondition = Not .CF_A11I481Cas
            End If
            ' A link runs only while no earlier link has hit, so at most one link's custom
            ' condition decides the chain.
            If Not _CaseCondition Then
                _CaseCondition = (AssemblyID = 48 AndAlso . _
                    QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside")
                If _CaseCondition Then
                    If .CFNotSet_A11I482Cas Then
                        .CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I482Cas = False
                    End If
                    ' A true A11I482Cas spares AssemblyID 48 even with a "Wood Inside" frame. The
                    ' instruction then keeps whatever rule 25619 decided.
                    _CaseCondition = Not .CF_A11I482Cas
                End If
            End If
            If Not _CaseCondition Then
                ' AssemblyID 49 is the first of four IDs that share A11I483Cas, its flag and its
                ' cached value.
                _CaseCondition = (AssemblyID = 49 AndAlso . _
                    QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside")
                If _CaseCondition Then
                    If .CFNotSet_A11I483Cas Then
                        .CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I483Cas = False
                    End If
                    _CaseCondition = Not .CF_A11I483Cas
                End If
            End If
            If Not _CaseCondition Then
                _CaseCondition = (AssemblyID = 164 AndAlso . _
                    QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside")
                If _CaseCondition Then
                    ' Only one AssemblyID can match per call, so A11I483Cas is asked at most once
                    ' in this function. The flag check here just stores the value on first use.
                    If .CFNotSet_A11I483Cas Then
                        .CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I483Cas = False
                    End If
                    _CaseCondition = Not .CF_A11I483Cas
                End If
            End If
            If Not _CaseCondition Then
                _CaseCondition = (AssemblyID = 165 AndAlso . _
                    QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside")
                If _CaseCondition Then
                    ' Same shared cache as the 49 and 164 links, now for AssemblyID 165.
                    If .CFNotSet_A11I483Cas Then
                        .CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I483Cas = False
                    End If
                    _CaseCondition = Not .CF_A11I483Cas
                End If
            End If
            If Not _CaseCondition Then
                _CaseCondition = (AssemblyID = 166 AndAlso . _
                    QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside")
                If _CaseCondition Then
                    ' Last link of the chain. If AssemblyID 166 does not match either,
                    ' _CaseCondition stays False and rule 72678 is skipped.
                    If .CFNotSet_A11I483Cas Then
                        .CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I483Cas = False
                    End If
                    _CaseCondition = Not .CF_A11I483Cas
                End If
            End If
            ' A hit anywhere in the chain removes the instruction under rule 72678, overriding a
            ' re-add from rule 25619.
            If _CaseCondition Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    72678, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
            ' Checked last, so AssemblyID 138 is always kept, whatever A11I517C1 says. 138 is not
            ' in the chain, so rule 72678 never fires for it.
            If AssemblyID = 138 Then
                _ReturnValue = True
                AddHistoryLogEntryFilterRule( _
                    60327, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.AddInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            ' The result is False when only rule 20793 fired, True after a re-add with no chain
            ' hit, and True for AssemblyID 138.
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Keeps the instruction only when the interior frame answer equals "PVC Capped Inside".
    ''' AssemblyID and InstructionID reach only the log, so every assembly handled here gets the
    ''' same outcome for the same answer.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case709(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE709(SourceWindow)
            ' Uses the = operator for a whole-string match, unlike the substring search in case
            ' 186. Any other answer string removes the instruction under rule 61724.
            If Not (. _
                QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    61724, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            ' True only when the frame answer matched; no entry is logged in that case.
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Only AssemblyID 11 can be removed here. Every other ID returns True without a log entry,
    ''' whatever the base product type is.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case186(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE186(SourceWindow)
            ' Removal needs sBasePType to lack "Sliding" anywhere in it, compared ignoring case
            ' under the invariant culture. IsNullOrEmpty runs first, so IndexOf is never called on
            ' Nothing. A null or empty value counts as lacking the word: "sliding door" keeps the
            ' instruction, while "" or Nothing removes it under rule 69180.
            If (AssemblyID = 11 AndAlso Not ((Not String.IsNullOrEmpty(.sBasePType) AndAlso . _
                sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))) Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    69180, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Acts only on product type Flush_470E once the sidelite question has an answer. "Unanswered",
    ''' or any other product type, returns True without logging.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case48(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE48(SourceWindow)
            If (.iPType = ProductTypes.Flush_470E AndAlso Not (. _
                QV2_UnitType_DirectSetSideliteOptionsAnswer = "Unanswered")) Then
                ' Among answered cases, only "Steel Sidelite" keeps the instruction. Every other
                ' answer removes it under rule 58745.
                If Not (. _
                    QV2_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite") Then
                    _ReturnValue = False
                    AddHistoryLogEntryFilterRule( _
                        58745, _
                        _ReturnValue, _
                        AssemblyID, _
                        InstructionID, _
                        -1, _
                        -1, _
                        BomHistoryActions.RemoveInstruction, _
                        BomHistoryTargets.Component)
                End If
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Keeps the instruction exactly when custom condition ICAP48 is true. Otherwise it returns
    ''' False and logs rule 58746, and AssemblyID plays no part in the decision.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case56(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE56(SourceWindow)
            ' ICAP48 is read only once here, so the not-set flag mostly records that the value is
            ' now stored on this WindowInfo_WNAIE56 wrapper.
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58746, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            ' False only after rule 58746; True otherwise, with no log entry.
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Same ICAP48 test as case 56, but read through WindowInfo_WNAIE57, with removal logged as
    ''' rule 59078.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case57(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE57(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            ' A false ICAP48 is the only way this function returns False.
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59078, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' ICAP48 alone decides the result; a removal is logged as rule 59079.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case58(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE58(SourceWindow)
            ' The fetch goes through this call's WindowInfo_WNAIE58 wrapper, and the flag is
            ' cleared so the stored value would be reused on any later read.
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59079, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Removes the instruction under rule 59080 when ICAP48 is false, and keeps it otherwise.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case59(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE59(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            ' When ICAP48 is true the default True is returned and nothing is logged.
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59080, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' ICAP48 test again, with rule 59081 logged on removal. Rules 59078 through 59082 cover cases
    ''' 57 through 61 in order.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case60(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE60(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59081, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Last of that run: a false ICAP48 returns False and logs rule 59082.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case61(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE61(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            ' The InstructionID passed here reaches only the log entry, never the decision.
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59082, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Removes the instruction under rule 58752 when ICAP48 is false. Cases 49 through 55 use rules
    ''' 58752 through 58758 in order.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case49(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE49(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            ' With ICAP48 true the function falls straight through to return True.
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58752, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Same ICAP48 rule through WindowInfo_WNAIE50, logging rule 58753 when the instruction is
    ''' removed.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case50(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE50(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58753, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' ICAP48 false leads to False and rule 58754; ICAP48 true leads to True.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case51(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE51(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58754, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Removal under rule 58755 depends on ICAP48 alone, read through WindowInfo_WNAIE52.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case52(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE52(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58755, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' A false ICAP48 removes the instruction and logs rule 58756.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case53(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE53(SourceWindow)
            ' CustomCondition receives a new parameter object built from SourceWindow, not from
            ' the wrapper.
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58756, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' ICAP48 decides alone, with rule 58757 on removal.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case54(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE54(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58757, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Last of the 49 to 55 run: rule 58758 is logged when a false ICAP48 removes the instruction.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case55(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE55(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    58758, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Always returns False. The ICAP48 step may log rule 59083, and the unconditional step after
    ''' it removes the instruction again under rule 59087. With ICAP48 false both entries are
    ''' logged; with it true only 59087 is.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case355(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE355(SourceWindow)
            If .CFNotSet_ICAP48 Then
                .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP48 = False
            End If
            If Not .CF_ICAP48 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59083, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
            ' The condition is constant, so this removal runs on every call, whatever ICAP48
            ' returned above.
            If True Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59087, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            ' Always False here, because the step above ran unconditionally.
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Uses custom condition ICAP355 instead of ICAP48; a false value removes the instruction under
    ''' rule 59088.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case362(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE362(SourceWindow)
            ' The ICAP355 result is stored on this call's WindowInfo_WNAIE362 wrapper, and its
            ' not-set flag is cleared.
            If .CFNotSet_ICAP355 Then
                .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP355 = False
            End If
            If Not .CF_ICAP355 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59088, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Same ICAP355 test as case 362, with removal logged as rule 59089.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case363(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE363(SourceWindow)
            If .CFNotSet_ICAP355 Then
                .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP355 = False
            End If
            If Not .CF_ICAP355 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59089, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' A false ICAP355 returns False under rule 59090; a true one keeps the instruction.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case364(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE364(SourceWindow)
            If .CFNotSet_ICAP355 Then
                .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP355 = False
            End If
            If Not .CF_ICAP355 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59090, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' ICAP355 alone decides; rule 59091 marks a removal. Rules 59088 through 59092 run in order
    ''' across cases 362 to 367.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case365(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE365(SourceWindow)
            If .CFNotSet_ICAP355 Then
                .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP355 = False
            End If
            If Not .CF_ICAP355 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59091, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
    ''' <summary>
    ''' Last ICAP355 case: a false value removes the instruction and logs rule 59092.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case367(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim _ReturnValue As Boolean = True
        With New WindowInfo_WNAIE367(SourceWindow)
            If .CFNotSet_ICAP355 Then
                .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP355 = False
            End If
            If Not .CF_ICAP355 Then
                _ReturnValue = False
                AddHistoryLogEntryFilterRule( _
                    59092, _
                    _ReturnValue, _
                    AssemblyID, _
                    InstructionID, _
                    -1, _
                    -1, _
                    BomHistoryActions.RemoveInstruction, _
                    BomHistoryTargets.Component)
            End If
#Disable Warning BC42353
            ' True unless rule 59092 fired.
            Return _ReturnValue
#Enable Warning BC42353
        End With
    End Function
#End Region
#End Region
End Class
