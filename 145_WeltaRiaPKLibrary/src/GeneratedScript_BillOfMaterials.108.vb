' Decides, case by case, whether one part stays in an assembly's bill of materials for a given
' window. Each CSAssemblyPartFiltering_CaseNNN method wraps SourceWindow in its case's
' WindowInfo_WNPE type and starts from True, meaning the part is kept. It then checks its rules in
' order. Each rule that matches sets the result to False and records an Excluding history entry
' for AssemblyID and PartID. Custom conditions are evaluated through CustomCondition only while
' the wrapper's CFNotSet_ flag is still set, and the result is stored in the matching CF_ field,
' so one wrapper evaluates a condition at most once.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia
Imports WeltaRia.BillOfMaterials.NonCS
Imports WeltaRia.BillOfMaterials.ESP.Consts
Imports ZALDETIA.DataAccess
Imports WeltaRia.PKLibrary.BillOfMaterials
Imports System.Data.OleDb
Imports WeltaRia.BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Custom Scripts"


    ''' <summary>
    ''' Keeps the part only when the frame sill type answer is exactly "Granite (7 1/4" only)"; any
    ''' other text, including an empty answer, excludes it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case270(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        ' Each call builds a fresh wrapper, so nothing read or cached here carries over to the
        ' next part.
        Dim winProps As New WindowInfo_WNPE270(SourceWindow)
        'sgt count1 rule count is 1
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        If winProps.QV2_Frame_SillTypeAnswer <> "Granite (7 1/4"" only)" Then
            RCRule1 = False
            ' RCRule1 is passed after it has been set to False, so the history entry records the
            ' outcome of this rule together with its own number.
            Me.AddHistoryLogEntryFilterRule(50631, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' True means the part is included, False means it is excluded.
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has a single rule: the part is excluded when the AcI907Cmto custom condition evaluates to
    ''' False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case272(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE272(SourceWindow)
        'sgt count1 rule count is 1
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        ' The check-then-set pattern is a lazy cache on the wrapper; clearing the flag after
        ' storing the value stops any later read in the same wrapper from calling CustomCondition
        ' again.
        If winProps.CFNotSet_AcI907Cmto Then
            winProps.CF_AcI907Cmto = CustomCondition("AcI907Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI907Cmto = False
        End If
        ' This reads the cached value, not a new evaluation, so it has to run after the block
        ' above has filled CF_AcI907Cmto.
        If Not winProps.CF_AcI907Cmto Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(71753, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has three independent exclusion rules. Rules do not stop at the first failure, so a window
    ''' that fails ICAP516 and also has a Mastergrain Frame logs both 49900 and 76896, and still
    ''' returns False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case251(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE251(SourceWindow)
        Dim RCRule1 As Boolean = True
        If winProps.CFNotSet_ICAP516 Then
            winProps.CF_ICAP516 = CustomCondition("ICAP516", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP516 = False
        End If
        If Not winProps.CF_ICAP516 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49900, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' ICAP263 also appears in Case242, Case243, Case249 and Case250, each with its own logged
        ' number. Every method builds a new wrapper, so the cache does not spread the result from
        ' one method to another.
        If winProps.CFNotSet_ICAP263 Then
            winProps.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP263 = False
        End If
        If Not winProps.CF_ICAP263 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(61938, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' This is an exact, case-sensitive string match, so only the text "Mastergrain Frame"
        ' triggers the exclusion.
        If winProps.QV2_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(76896, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' RCRule1 is never set back to True here, so the result is False when any one of the three
        ' rules matched.
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has a single rule that excludes the part when the ICAP498 custom condition is False. It has
    ''' the same shape as Case253 and Case254, which differ only in the condition name and the
    ''' logged number.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case252(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE252(SourceWindow)
        'sgt count1 rule count is 1
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        If winProps.CFNotSet_ICAP498 Then
            winProps.CF_ICAP498 = CustomCondition("ICAP498", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP498 = False
        End If
        If Not winProps.CF_ICAP498 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49931, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has the same single-condition shape as Case252, using ICAP499 and logging 49932.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case253(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE253(SourceWindow)
        'sgt count1 rule count is 1
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        If winProps.CFNotSet_ICAP499 Then
            winProps.CF_ICAP499 = CustomCondition("ICAP499", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP499 = False
        End If
        If Not winProps.CF_ICAP499 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49932, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has the same single-condition shape, using ICAP500 and logging 49933.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case254(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE254(SourceWindow)
        'sgt count1 rule count is 1
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        If winProps.CFNotSet_ICAP500 Then
            winProps.CF_ICAP500 = CustomCondition("ICAP500", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP500 = False
        End If
        If Not winProps.CF_ICAP500 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49933, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has two rules. The first excludes the part for any hardware type other than the exact MP
    ''' Active text. The second excludes it for a "Glass Only" unit type, whatever the hardware.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case260(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE260(SourceWindow)
        'sgt count1 rule count is 2
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        ' The test is "not equal", so an empty or missing hardware answer also excludes the part.
        If winProps.QV2_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49416, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        'sgt case2 RowCount is 1
        If winProps.QV4_UnitType_UnitTypeAnswer = "Glass Only" Then
            ' This runs even when the first rule has already excluded the part, so a Glass Only
            ' unit with different hardware logs both 49416 and 79788.
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(79788, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Excludes the part for either of two call-height answers, or for a Glass Only unit, and logs
    ''' a separate entry for each rule that matches.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case265(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE265(SourceWindow)
        'sgt count1 rule count is 2
        'sgt case1 RowCount is 2
        Dim RCRule1 As Boolean = True
        ' Both strings are compared exactly. A height answer that matches neither of them passes
        ' this rule.
        If winProps.DV1_CallHeightAnswer = "79""82.625" OrElse winProps.DV1_CallHeightAnswer = "Custom Frame Height 79""-99" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49511, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        'sgt case2 RowCount is 1
        If winProps.QV3_UnitType_UnitTypeAnswer = "Glass Only" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(79789, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Keeps the part only when sGA begins with "Simulated", ignoring case.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case241(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE241(SourceWindow)
        'sgt count1 rule count is 1
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        ' The IsNullOrEmpty guard stops StartsWith from being called on a null value; a null or
        ' empty sGA counts as a failed match, so the part is excluded. For example, "simulated
        ' divided lite" passes, while "True Divided" is excluded.
        If Not (Not String.IsNullOrEmpty(winProps.sGA) AndAlso winProps.sGA.StartsWith("Simulated", System.StringComparison.InvariantCultureIgnoreCase) = True) Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(27771, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' The first two blocks are mutually exclusive on iPType: a value of 1 is checked against
    ''' ICAP431, and any other value is checked against ICAP513. After that, every window also faces
    ''' the ICAP263 rule and the Mastergrain Frame rule.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case242(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE242(SourceWindow)
        Dim RCRule1 As Boolean = True
        ' Only one of the ICAP513 and ICAP431 conditions is ever evaluated for a given window,
        ' because the two If blocks test opposite values of iPType.
        If winProps.iPType <> 1 Then
            If winProps.CFNotSet_ICAP513 Then
                winProps.CF_ICAP513 = CustomCondition("ICAP513", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP513 = False
            End If
            If Not winProps.CF_ICAP513 Then
                RCRule1 = False
                Me.AddHistoryLogEntryFilterRule(49897, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
            End If
        End If
        If winProps.iPType = 1 Then
            If winProps.CFNotSet_ICAP431 Then
                winProps.CF_ICAP431 = CustomCondition("ICAP431", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP431 = False
            End If
            If Not winProps.CF_ICAP431 Then
                RCRule1 = False
                Me.AddHistoryLogEntryFilterRule(57386, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
            End If
        End If
        ' Runs whatever the iPType, so a window with iPType 1 that fails both ICAP431 and ICAP263
        ' logs 57386 and 61935.
        If winProps.CFNotSet_ICAP263 Then
            winProps.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP263 = False
        End If
        If Not winProps.CF_ICAP263 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(61935, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' This is the last rule, so a matching Mastergrain answer excludes the part even when
        ' every custom condition passed.
        If winProps.QV2_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(76893, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Combines an ICAP263 AND ICAP431 requirement, a transom-material rule that applies when
    ''' iPType is 1, a rule that excludes the part when AcI45C1 is true, and the Mastergrain rule.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case243(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE243(SourceWindow)
        Dim RCRule1 As Boolean = True
        If winProps.CFNotSet_ICAP263 Then
            winProps.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP263 = False
        End If
        ' ICAP431 is evaluated only after ICAP263 has come out True, which avoids the second
        ' custom-condition call when the first one has already failed.
        If winProps.CF_ICAP263 AndAlso winProps.CFNotSet_ICAP431 Then
            winProps.CF_ICAP431 = CustomCondition("ICAP431", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP431 = False
        End If
        ' OrElse stops at the first test, so CF_ICAP431 is read only when ICAP263 is True, which
        ' is exactly when the block above filled it. The part is excluded unless both conditions
        ' hold.
        If Not winProps.CF_ICAP263 OrElse Not winProps.CF_ICAP431 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(32805, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' With iPType 1, any transom material other than exactly "Wood" excludes the part. Windows
        ' with any other iPType skip this rule entirely.
        If winProps.iPType = 1 AndAlso winProps.QV2_Frame_TransomFrameMaterialAnswer <> "Wood" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(52957, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        If winProps.CFNotSet_AcI45C1 Then
            winProps.CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI45C1 = False
        End If
        ' Unlike the earlier conditions, this one is not negated: the part is excluded when
        ' AcI45C1 evaluates to True.
        If winProps.CF_AcI45C1 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(64520, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        If winProps.QV4_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(76897, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Three exclusion rules are followed by one inclusion rule. Because the inclusion rule runs
    ''' last and sets the result back to True, it overrides every exclusion above it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case244(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE244(SourceWindow)
        Dim RCRule1 As Boolean = True
        ' Excludes the part for a non-PVC exterior, or for a Welded PVC transom even when the
        ' exterior is PVC.
        If winProps.QV2_Frame_ExteriorFrameMaterialAnswer <> "PVC" OrElse winProps.QV3_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(32796, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' This overlaps the first test, so a non-PVC exterior logs both 32796 and 50707. A PVC
        ' exterior with a Welded PVC transom logs only 32796.
        If winProps.QV2_Frame_ExteriorFrameMaterialAnswer <> "PVC" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(50707, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' Applies only when iPType is 1; in that case, a transom material other than exactly Wood
        ' excludes the part.
        If winProps.iPType = 1 AndAlso winProps.QV3_Frame_TransomFrameMaterialAnswer <> "Wood" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(52955, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' These conditions are the opposite of the previous rule's transom test, so when this
        ' block runs, that rule did not fire. Exclusions from the first two rules can still be in
        ' effect, though.
        If winProps.iPType = 1 AndAlso winProps.QV3_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso winProps.QV4_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
            If winProps.CFNotSet_HasOutswingMainWindow Then
                winProps.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_HasOutswingMainWindow = False
            End If
            ' For example, with iPType 1, a non-PVC exterior, a Wood transom, a "PVC Capped
            ' Inside" interior and an outswing main window, the part is first excluded twice and
            ' then brought back: the method logs 32796, 50707 and 79834, and returns True.
            If winProps.CF_HasOutswingMainWindow Then
                RCRule1 = True
                ' This is the only entry in this file logged with BomHistoryActions.Including.
                Me.AddHistoryLogEntryFilterRule(79834, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Including, BomHistoryTargets.Part)
            End If
        End If
        ' The result depends on the order of the rules: moving the inclusion rule above the
        ' exclusion rules would let them exclude the part again.
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has the same three-rule shape as Case250, using ICAP514 in place of ICAP515 and logging
    ''' 49898, 61936 and 76894.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case249(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE249(SourceWindow)
        'sgt count1 rule count is 3
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        ' This check-then-set pattern is the same lazy cache used for every custom condition in
        ' the file.
        If winProps.CFNotSet_ICAP514 Then
            winProps.CF_ICAP514 = CustomCondition("ICAP514", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP514 = False
        End If
        If Not winProps.CF_ICAP514 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49898, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        'sgt case2 RowCount is 1
        If winProps.CFNotSet_ICAP263 Then
            winProps.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP263 = False
        End If
        If Not winProps.CF_ICAP263 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(61936, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        'sgt case3 RowCount is 1
        If winProps.QV2_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(76894, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has the same shape as Case249, with ICAP515 as its own condition; the part is excluded if
    ''' any of the three rules matches.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case250(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE250(SourceWindow)
        'sgt count1 rule count is 3
        'sgt case1 RowCount is 1
        Dim RCRule1 As Boolean = True
        If winProps.CFNotSet_ICAP515 Then
            winProps.CF_ICAP515 = CustomCondition("ICAP515", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP515 = False
        End If
        If Not winProps.CF_ICAP515 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(49899, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        'sgt case2 RowCount is 1
        If winProps.CFNotSet_ICAP263 Then
            winProps.CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP263 = False
        End If
        If Not winProps.CF_ICAP263 Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(61937, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        'sgt case3 RowCount is 1
        If winProps.QV2_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(76895, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Has a single rule that excludes the part only when iPType is 1 and the transom material is
    ''' not exactly Wood. The same transom rule appears in Case243 and Case244 with different logged
    ''' numbers.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case207(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE207(SourceWindow)
        Dim RCRule1 As Boolean = True
        ' With any other iPType, the part is always kept.
        If winProps.iPType = 1 AndAlso winProps.QV2_Frame_TransomFrameMaterialAnswer <> "Wood" Then
            RCRule1 = False
            Me.AddHistoryLogEntryFilterRule(53016, RCRule1, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Sends each window to exactly one helper. If the base type contains "Sliding", ignoring case,
    ''' the R70414 helper is used; in every other case, including a null or empty base type, the
    ''' R70415 helper is used.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case214(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim winProps As New WindowInfo_WNPE214(SourceWindow)
        Dim RCRule1 As Boolean = True
        ' IndexOf >= 0 matches "Sliding" anywhere in the text, so both "Sliding Patio" and
        ' "Multi-sliding" take this branch.
        If Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' The shared wrapper is passed in, so the helper reads and fills the same condition
            ' cache this method created.
            RCRule1 = CSAssemblyPartFiltering_Case214_R70414(SourceWindow, AssemblyID, PartID, RCRule1, winProps)
        End If
        ' This is the exact negation of the test above, so the two helper calls can never both run
        ' or both be skipped.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            RCRule1 = CSAssemblyPartFiltering_Case214_R70415(SourceWindow, AssemblyID, PartID, RCRule1, winProps)
        End If
        Return RCRule1
    End Function


    ''' <summary>
    ''' Receives the result so far in rc and returns it, changed only when AcI755Cmts fails. It
    ''' relies on the caller's winProps so that the cached condition stays on one wrapper.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case214_R70414(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE214) As Boolean
        If winProps.CFNotSet_AcI755Cmts Then
            winProps.CF_AcI755Cmts = CustomCondition("AcI755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI755Cmts = False
        End If
        ' A True condition leaves rc as the caller passed it, which is True when this is the first
        ' rule run for the part.
        If Not winProps.CF_AcI755Cmts Then
            rc = False
            Me.AddHistoryLogEntryFilterRule(70361, rc, AssemblyID, , PartID, , BomHistoryActions.Excluding, BomHistoryTargets.Part)
        End If
        ' rc is passed ByVal, so returning it is the only way the caller sees the exclusion.
        Return rc
    End Function


#End Region

End Class
