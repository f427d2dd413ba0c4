' Decides, for one window and one bill-of-materials assembly instruction, whether that instruction
' is kept. Each CSAssemblyInstructionFiltering_CaseNNN method starts from inclusion and applies
' its own fixed sequence of rules. The rules read answers and product fields from a case-specific
' WindowInfo_WNAIE wrapper built over the source window. Some rules also call CustomCondition by
' name, with a CustomWindowBOMExclusionConditionParam for that window, and store the result on the
' wrapper with a CFNotSet_ flag so it is computed at most once through that wrapper. Every rule
' that fires calls AddHistoryLogEntryFilterRule with its own id and the updated result, so one
' call can log several entries, and the last value of bInclude is returned.
Imports ZALDETIA.Components.ATableDataAccess.ATable
Imports ZALDETIA.DebugLogClient
Imports ZALDETIA.DataTransferObjects.ComponentAddin
Imports ZALDETIA.Components
Imports ZALDETIA.Language
Imports ZALDETIA.Framework
Imports WeltaRia
Imports ZALDETIA.Tools.ItemNumberBuilder
Imports INIChangeUI.Logic.LogicTreeBuilder
Imports INIChangeUI.Framework

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CS Filter Case Statements"

    ''' <summary>
    ''' Excludes the instruction when neither A11I517C3 nor A11I517C4 holds, and separately when the
    ''' product type text contains "Sliding"; both rules run, so both exclusions can be logged for
    ''' the same call.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case458(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim bCondition As Boolean
        ' The wrapper is created fresh on each call, so its CF_ and CFNotSet_ pairs only avoid
        ' repeated CustomCondition calls within this method's use of that wrapper.
        Dim WNAIE458 As New WindowInfo_WNAIE458(SourceWindow)
        If WNAIE458.CFNotSet_A11I517C3 Then
            ' CustomCondition gets the condition name and a new param object over the same source
            ' window; the flag is cleared right after, so later checks read the stored result.
            WNAIE458.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WNAIE458.CFNotSet_A11I517C3 = False
        End If
        bCondition = Not WNAIE458.CF_A11I517C3
        ' C4 is reached only when C3 is false, so the exclusion needs both to be false; if C3 is
        ' true, C4 is never evaluated here.
        If bCondition Then
            If WNAIE458.CFNotSet_A11I517C4 Then
                WNAIE458.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE458.CFNotSet_A11I517C4 = False
            End If
            bCondition = Not WNAIE458.CF_A11I517C4
        End If
        If bCondition Then
            bInclude = False
            AddHistoryLogEntryFilterRule(27041, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' IndexOf is invariant and case-insensitive, so "Sliding" can appear in any case anywhere
        ' in the text. A null or empty sPType maps to -1 and never excludes. Example: sPType
        ' "Patio Sliding" gives index 6, which is >= 0, so the instruction is dropped.
        If (If(String.IsNullOrEmpty(WNAIE458.sPType), -1, WNAIE458.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase)) >= 0) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(53185, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Same shape as Case458 without the C3 test: the instruction is excluded when A11I517C4 is
    ''' false or when the product type contains "Sliding".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case459(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim WNAIE459 As New WindowInfo_WNAIE459(SourceWindow)
        If WNAIE459.CFNotSet_A11I517C4 Then
            WNAIE459.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WNAIE459.CFNotSet_A11I517C4 = False
        End If
        If Not WNAIE459.CF_A11I517C4 Then
            bInclude = False
            AddHistoryLogEntryFilterRule(27044, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' This runs even after the first rule has excluded, so a single call can log both entries.
        If (If(String.IsNullOrEmpty(WNAIE459.sPType), -1, WNAIE459.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase)) >= 0) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(53186, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Unconditional exclusion: the constant True guard means every call returns False and logs one
    ''' entry, whatever the window or IDs. SourceWindow is not read.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case441(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        If (True) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(26916, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Behaves the same as Case441 except for the id logged; the window argument is not read.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case440(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        If (True) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(26915, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    Private Function CSAssemblyInstructionFiltering_Case213(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim WNAIE213 As New WindowInfo_WNAIE213(SourceWindow)
        ' Only the two exact answers "None" and "Unanswered" exclude; any other value keeps the
        ' instruction.
        If (WNAIE213.QV2_Hardware_PeepSiteAnswer = "None" OrElse WNAIE213.QV2_Hardware_PeepSiteAnswer = "Unanswered") Then
            bInclude = False
            AddHistoryLogEntryFilterRule(7334, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Applies three independent exclusion rules in order: a missing or unanswered peep site, a
    ''' sliding product, and series 20 or Eldorado. Each rule logs its own entry, and none can
    ''' restore inclusion.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case212(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim bCondition As Boolean
        Dim WNAIE212 As New WindowInfo_WNAIE212(SourceWindow)
        If (WNAIE212.QV2_Hardware_PeepSiteAnswer = "Unanswered" OrElse WNAIE212.QV2_Hardware_PeepSiteAnswer = "None") Then
            bInclude = False
            AddHistoryLogEntryFilterRule(47147, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' Sliding is detected by the first of three tests to succeed: the sPType text, then the
        ' sBasePType text, then the IsThisASliderDoor custom condition. Example: sPType "Casement"
        ' and sBasePType "Sliding Patio" make the second test true, so CustomCondition is never
        ' called.
        bCondition = (If(String.IsNullOrEmpty(WNAIE212.sPType), -1, WNAIE212.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase)) >= 0)
        If Not bCondition Then
            bCondition = (If(String.IsNullOrEmpty(WNAIE212.sBasePType), -1, WNAIE212.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase)) >= 0)
        End If
        If Not bCondition Then
            If WNAIE212.CFNotSet_IsThisASliderDoor Then
                WNAIE212.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE212.CFNotSet_IsThisASliderDoor = False
            End If
            bCondition = WNAIE212.CF_IsThisASliderDoor
        End If
        If bCondition Then
            bInclude = False
            AddHistoryLogEntryFilterRule(66223, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' Series id 20 or the Eldorado product type excludes on its own, whatever the earlier
        ' rules decided.
        If ((WNAIE212.iSeriesID = 20) OrElse (WNAIE212.iPType = WeltaRia.ProductTypes.ePT_Eldorado)) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(70658, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    Private Function CSAssemblyInstructionFiltering_Case645(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim WNAIE645 As New WindowInfo_WNAIE645(SourceWindow)
        ' Excludes only when both parts hold: the product type is Awning and the transom frame
        ' material answer is "Wood". A wood transom on any other product type stays included.
        If (WNAIE645.iPType = WeltaRia.ProductTypes.ePT_Awning AndAlso WNAIE645.QV2_Frame_TransomFrameMaterialAnswer = "Wood") Then
            bInclude = False
            AddHistoryLogEntryFilterRule(53842, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Runs three exclusion rules driven by swing orientation. Assembly 13 is handled separately
    ''' from every other assembly: other assemblies check single custom conditions, while assembly
    ''' 13 is excluded only when a whole set of custom conditions is false.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case696(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim bCondition As Boolean
        Dim WNAIE696 As New WindowInfo_WNAIE696(SourceWindow)
        ' Rule one excludes inswing units whose strip answer is anything other than "Polyflex
        ' Strip".
        If (WNAIE696.QV2_UnitType_SwingOrientationAnswer = "Inswing" AndAlso Not (WNAIE696.QV4_Frame_PolyflexStripAnswer = "Polyflex Strip")) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(61135, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' Rule two is an OR of three branches, each tried only if the one before left bCondition
        ' false: non-13 inswing with AcI439Cmag false, non-13 inswing with ICAP432 false, or
        ' assembly 13 inswing with all of AcI493Cmag through AcI496Cmag false.
        bCondition = (Not (AssemblyID = 13) AndAlso WNAIE696.QV2_UnitType_SwingOrientationAnswer = "Inswing")
        If bCondition Then
            If WNAIE696.CFNotSet_AcI439Cmag Then
                WNAIE696.CF_AcI439Cmag = CustomCondition("AcI439Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE696.CFNotSet_AcI439Cmag = False
            End If
            bCondition = Not WNAIE696.CF_AcI439Cmag
        End If
        If Not bCondition Then
            ' The guard is recomputed rather than reused because bCondition now holds the negated
            ' AcI439Cmag result, not the assembly and swing test.
            bCondition = (Not (AssemblyID = 13) AndAlso WNAIE696.QV2_UnitType_SwingOrientationAnswer = "Inswing")
            If bCondition Then
                If WNAIE696.CFNotSet_ICAP432 Then
                    WNAIE696.CF_ICAP432 = CustomCondition("ICAP432", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_ICAP432 = False
                End If
                bCondition = Not WNAIE696.CF_ICAP432
            End If
        End If
        If Not bCondition Then
            ' Each following test runs only while bCondition stays true, so the chain stops at the
            ' first custom condition that is true. Example: assembly 13, Inswing, AcI493Cmag false
            ' and AcI494Cmag true make bCondition false at the second step. AcI495Cmag and
            ' AcI496Cmag are then never evaluated, and this rule logs nothing.
            bCondition = (AssemblyID = 13 AndAlso WNAIE696.QV2_UnitType_SwingOrientationAnswer = "Inswing")
            If bCondition Then
                If WNAIE696.CFNotSet_AcI493Cmag Then
                    WNAIE696.CF_AcI493Cmag = CustomCondition("AcI493Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI493Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI493Cmag
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI494Cmag Then
                    WNAIE696.CF_AcI494Cmag = CustomCondition("AcI494Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI494Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI494Cmag
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI495Cmag Then
                    WNAIE696.CF_AcI495Cmag = CustomCondition("AcI495Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI495Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI495Cmag
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI496Cmag Then
                    WNAIE696.CF_AcI496Cmag = CustomCondition("AcI496Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI496Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI496Cmag
            End If
        End If
        If bCondition Then
            bInclude = False
            AddHistoryLogEntryFilterRule(61136, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' Rule three mirrors rule two for Outswing. A non-13 assembly is excluded when ICAP432 is
        ' false; assembly 13 is excluded only when all eight conditions tested below are false.
        bCondition = (Not (AssemblyID = 13) AndAlso WNAIE696.QV2_UnitType_SwingOrientationAnswer = "Outswing")
        If bCondition Then
            If WNAIE696.CFNotSet_ICAP432 Then
                WNAIE696.CF_ICAP432 = CustomCondition("ICAP432", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE696.CFNotSet_ICAP432 = False
            End If
            bCondition = Not WNAIE696.CF_ICAP432
        End If
        If Not bCondition Then
            ' For assembly 13 the eight conditions are tested in a fixed order and stop at the
            ' first true one. The Cmag entries share their cache fields with rule two, so a value
            ' already computed there is reused rather than evaluated again.
            bCondition = (AssemblyID = 13 AndAlso WNAIE696.QV2_UnitType_SwingOrientationAnswer = "Outswing")
            If bCondition Then
                If WNAIE696.CFNotSet_AcI493Cmag Then
                    WNAIE696.CF_AcI493Cmag = CustomCondition("AcI493Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI493Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI493Cmag
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI493Ccomp Then
                    WNAIE696.CF_AcI493Ccomp = CustomCondition("AcI493Ccomp", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI493Ccomp = False
                End If
                bCondition = Not WNAIE696.CF_AcI493Ccomp
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI494Ccomp Then
                    WNAIE696.CF_AcI494Ccomp = CustomCondition("AcI494Ccomp", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI494Ccomp = False
                End If
                bCondition = Not WNAIE696.CF_AcI494Ccomp
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI494Cmag Then
                    WNAIE696.CF_AcI494Cmag = CustomCondition("AcI494Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI494Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI494Cmag
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI495Cmag Then
                    WNAIE696.CF_AcI495Cmag = CustomCondition("AcI495Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI495Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI495Cmag
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI495Ccomp Then
                    WNAIE696.CF_AcI495Ccomp = CustomCondition("AcI495Ccomp", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI495Ccomp = False
                End If
                bCondition = Not WNAIE696.CF_AcI495Ccomp
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI496Ccomp Then
                    WNAIE696.CF_AcI496Ccomp = CustomCondition("AcI496Ccomp", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI496Ccomp = False
                End If
                bCondition = Not WNAIE696.CF_AcI496Ccomp
            End If
            If bCondition Then
                If WNAIE696.CFNotSet_AcI496Cmag Then
                    WNAIE696.CF_AcI496Cmag = CustomCondition("AcI496Cmag", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE696.CFNotSet_AcI496Cmag = False
                End If
                bCondition = Not WNAIE696.CF_AcI496Cmag
            End If
        End If
        If bCondition Then
            bInclude = False
            AddHistoryLogEntryFilterRule(61137, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Excludes when the ICAP696 custom condition is false; no other window data is read.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case697(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim WNAIE697 As New WindowInfo_WNAIE697(SourceWindow)
        If WNAIE697.CFNotSet_ICAP696 Then
            WNAIE697.CF_ICAP696 = CustomCondition("ICAP696", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WNAIE697.CFNotSet_ICAP696 = False
        End If
        If (Not WNAIE697.CF_ICAP696) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(60932, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Starts with an exclusion for any interior frame material other than "PVC Capped Inside",
    ''' then may force inclusion. The assembly id selects one custom condition: 29 and 164 use
    ''' A11I481Cas, 48 and 165 use A11I482Cas, and 49 and 166 use A11I483Cas. If that condition is
    ''' true, the result is set back to True and an eIncluded entry is logged.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case711(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim bCondition As Boolean
        Dim WNAIE711 As New WindowInfo_WNAIE711(SourceWindow)
        If (Not (WNAIE711.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside")) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(61725, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' The assembly checks form an OR chain. An id matches at most one branch, so at most one
        ' custom condition is evaluated. Assemblies outside the six listed ids leave bCondition
        ' false, and the method returns whatever the material rule decided.
        bCondition = (AssemblyID = 29)
        If bCondition Then
            If WNAIE711.CFNotSet_A11I481Cas Then
                WNAIE711.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE711.CFNotSet_A11I481Cas = False
            End If
            bCondition = WNAIE711.CF_A11I481Cas
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 48)
            If bCondition Then
                If WNAIE711.CFNotSet_A11I482Cas Then
                    WNAIE711.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE711.CFNotSet_A11I482Cas = False
                End If
                bCondition = WNAIE711.CF_A11I482Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 49)
            If bCondition Then
                If WNAIE711.CFNotSet_A11I483Cas Then
                    WNAIE711.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE711.CFNotSet_A11I483Cas = False
                End If
                bCondition = WNAIE711.CF_A11I483Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 164)
            If bCondition Then
                If WNAIE711.CFNotSet_A11I481Cas Then
                    WNAIE711.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE711.CFNotSet_A11I481Cas = False
                End If
                bCondition = WNAIE711.CF_A11I481Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 165)
            If bCondition Then
                If WNAIE711.CFNotSet_A11I482Cas Then
                    WNAIE711.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE711.CFNotSet_A11I482Cas = False
                End If
                bCondition = WNAIE711.CF_A11I482Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 166)
            If bCondition Then
                If WNAIE711.CFNotSet_A11I483Cas Then
                    WNAIE711.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE711.CFNotSet_A11I483Cas = False
                End If
                bCondition = WNAIE711.CF_A11I483Cas
            End If
        End If
        ' This overrides the material exclusion above. Example: a material answer of "Wood" sets
        ' bInclude to False, but AssemblyID 165 with A11I482Cas true sets it back to True. Both an
        ' excluded and an included entry are then logged, and the method returns True.
        If bCondition Then
            bInclude = True
            AddHistoryLogEntryFilterRule(61759, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eIncluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Same rule structure and the same assembly-to-condition mapping as Case711; only the logged
    ''' ids differ.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case712(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim bCondition As Boolean
        Dim WNAIE712 As New WindowInfo_WNAIE712(SourceWindow)
        If (Not (WNAIE712.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside")) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(61726, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        bCondition = (AssemblyID = 29)
        If bCondition Then
            If WNAIE712.CFNotSet_A11I481Cas Then
                WNAIE712.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE712.CFNotSet_A11I481Cas = False
            End If
            bCondition = WNAIE712.CF_A11I481Cas
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 48)
            If bCondition Then
                If WNAIE712.CFNotSet_A11I482Cas Then
                    WNAIE712.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE712.CFNotSet_A11I482Cas = False
                End If
                bCondition = WNAIE712.CF_A11I482Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 49)
            If bCondition Then
                If WNAIE712.CFNotSet_A11I483Cas Then
                    WNAIE712.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE712.CFNotSet_A11I483Cas = False
                End If
                bCondition = WNAIE712.CF_A11I483Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 164)
            If bCondition Then
                If WNAIE712.CFNotSet_A11I481Cas Then
                    WNAIE712.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE712.CFNotSet_A11I481Cas = False
                End If
                bCondition = WNAIE712.CF_A11I481Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 165)
            If bCondition Then
                If WNAIE712.CFNotSet_A11I482Cas Then
                    WNAIE712.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE712.CFNotSet_A11I482Cas = False
                End If
                bCondition = WNAIE712.CF_A11I482Cas
            End If
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 166)
            If bCondition Then
                If WNAIE712.CFNotSet_A11I483Cas Then
                    WNAIE712.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WNAIE712.CFNotSet_A11I483Cas = False
                End If
                bCondition = WNAIE712.CF_A11I483Cas
            End If
        End If
        ' As in Case711, a true mapped condition sets the result back to True even after the
        ' material rule excluded it.
        If bCondition Then
            bInclude = True
            AddHistoryLogEntryFilterRule(61761, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eIncluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

    ''' <summary>
    ''' Applies five exclusion rules in sequence. None of them sets the result back to True, so any
    ''' one firing is enough to drop the instruction, and each one that fires logs its own entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case481(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bInclude As Boolean = True
        Dim WNAIE481 As New WindowInfo_WNAIE481(SourceWindow)
        ' A base product type of Window with configuration value 0 excludes; a nonzero iPConf or a
        ' different base type skips this rule.
        If (WNAIE481.iBasePType = WeltaRia.ProductTypes.ePT_Window AndAlso WNAIE481.iPConf = 0) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(28406, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        If (WNAIE481.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then
            ' A11I706C1 is evaluated only for the "Box to Box - Modular" mulling answer, and it
            ' excludes only when it is true.
            If WNAIE481.CFNotSet_A11I706C1 Then
                WNAIE481.CF_A11I706C1 = CustomCondition("A11I706C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WNAIE481.CFNotSet_A11I706C1 = False
            End If
            If (WNAIE481.CF_A11I706C1) Then
                bInclude = False
                AddHistoryLogEntryFilterRule(42615, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
            End If
        End If
        If (If(String.IsNullOrEmpty(WNAIE481.sPType), -1, WNAIE481.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase)) >= 0) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(53180, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        ' Unlike Case645, the Awning product type alone excludes here, with no frame material
        ' test.
        If (WNAIE481.iPType = WeltaRia.ProductTypes.ePT_Awning) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(53909, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        If ((WNAIE481.iSeriesID = 20) OrElse (WNAIE481.iPType = WeltaRia.ProductTypes.ePT_Eldorado)) Then
            bInclude = False
            AddHistoryLogEntryFilterRule(70665, bInclude, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eExcluded, BomHistoryTargets.eAssemblyInstruction)
        End If
        Return bInclude
    End Function

#End Region

End Class
