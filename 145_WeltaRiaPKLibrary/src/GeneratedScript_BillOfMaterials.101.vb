' Decides, case by case, whether one part of an assembly stays in a window's bill of materials
' (True) or is left out (False), and writes each decision to the history log through
' AddHistoryLogEntryFilterRule with a rule number and a Filter_Allow or Filter_Deny action. Each
' CaseNNN function starts with rc = True, builds a WindowInfo_WNPENNN object from the window and
' runs its checks in order. A failing check sets rc to False and logs it. Later checks can log
' again but never set rc back to True. The Case415 and Case417 rule helpers take rc and the props
' objects from their caller and pass back a possibly changed rc, so the results chain. Named
' custom conditions are evaluated lazily through CustomCondition and cached on the props object
' with CFNotSet flags, so each one is computed at most once per props instance.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataServices
Imports WeltaRia
Imports WeltaRia.[Interface]
Imports ZALDETIA.LanguageLibrary
Imports ZALDETIA.UserInterface
Imports ZALDETIA.DataLayer.BackwardCompatibility
Imports WeltaRia.Classes

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Assembly/Part Filtering Begin"

    ''' <summary>
    ''' Runs two separate glazing-method rule groups in sequence. "Thermo Exterior &amp; Interior"
    ''' matches both lists, so for that answer R85485 may run first and R85490 then receives the rc
    ''' it returned. For a glazing answer in neither list, or when the row condition is false, rc
    ''' comes back exactly as it was passed in.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case415_R85487(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE415) As Boolean
        If winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" OrElse _
         winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" OrElse _
         winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" Then
            ' Lazy caching: a True CFNotSet flag means the condition has not yet been evaluated on
            ' this winProps. It is computed once and the flag is cleared, so later calls with the
            ' same winProps reuse the stored result instead of calling CustomCondition again.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            If winProps.CF_DoesAssemblyNameContainExteriorRow Then
                rc = CSAssemblyPartFiltering_Case415_R85485(SourceWindow, AssemblyID, PartID, rc, winProps)
            End If
        End If
        If winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" OrElse _
         winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            If winProps.CF_DoesAssemblyNameContainInteriorRow Then
                rc = CSAssemblyPartFiltering_Case415_R85490(SourceWindow, AssemblyID, PartID, rc, winProps)
            End If
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Can only switch the part to allowed (rc = True, logged as Filter_Allow under 84870), never
    ''' deny it. It does so when the base type contains "Sliding" and AcI755CGTO holds; otherwise
    ''' the incoming rc passes through. The CF_AcI755CGTO cache is shared with R85490 and R85489, so
    ''' when both Case415 groups fire, the condition is evaluated only once.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case415_R85485(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE415) As Boolean
        ' The null/empty test comes first, and AndAlso short-circuits, so IndexOf is never called
        ' on Nothing. The match ignores case: "SLIDING PATIO" gives index 0 and passes, while
        ' "Casement" gives -1 and skips the rule.
        If (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso _
       winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            If winProps.CF_AcI755CGTO Then
                rc = True
                AddHistoryLogEntryFilterRule(84870, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Allow, NonCS_BillOfMaterials.BomHistoryTargets.Part)
            End If
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same sliding and AcI755CGTO test as R85485, reached through the interior-row branch, but
    ''' logged under rule 85486.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case415_R85490(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE415) As Boolean
        If (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso _
       winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            If winProps.CF_AcI755CGTO Then
                rc = True
                AddHistoryLogEntryFilterRule(85486, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Allow, NonCS_BillOfMaterials.BomHistoryTargets.Part)
            End If
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same test again, this time logged under rule 85488. Like the other two helpers, it only
    ''' turns rc to True and otherwise returns the rc it received.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case415_R85489(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE415) As Boolean
        If (Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso _
         winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            If winProps.CF_AcI755CGTO Then
                rc = True
                AddHistoryLogEntryFilterRule(85488, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Allow, NonCS_BillOfMaterials.BomHistoryTargets.Part)
            End If
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The grille app is read from the window and wrapped together with the window props. The two
    ''' iGAI tests are complements, so exactly one of R67463 or R68109 runs for any window.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case417(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim ga As AGrilleApp = Nothing
        ga = win.Grilleapp
        Dim gaProps As New GrilleAppInfo_WNPE417(ga)
        Dim winProps As New WindowInfo_WNPE417(win)
        If (gaProps.iGAI <> 0) Then
            rc = CSAssemblyPartFiltering_Case417_R67463(SourceWindow, AssemblyID, PartID, rc, gaProps, winProps)
        End If
        If (gaProps.iGAI = 0) Then
            rc = CSAssemblyPartFiltering_Case417_R68109(SourceWindow, AssemblyID, PartID, rc, gaProps, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Denies the part (rule 68097) when AcI776CMTO holds; gaProps is received but not read here.
    ''' If the condition is false, rc stays as passed in, which is True from Case417.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case417_R67463(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal gaProps As GrilleAppInfo_WNPE417, ByVal winProps As WindowInfo_WNPE417) As Boolean
        If winProps.CFNotSet_AcI776CMTO Then
            winProps.CF_AcI776CMTO = CustomCondition("AcI776CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI776CMTO = False
        End If
        If winProps.CF_AcI776CMTO Then
            rc = False
            AddHistoryLogEntryFilterRule(68097, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case417_R68109(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal gaProps As GrilleAppInfo_WNPE417, ByVal winProps As WindowInfo_WNPE417) As Boolean
        ' This repeats the caller's iGAI = 0 test, so a call from Case417 always denies here under
        ' 67900. The per-assembly check below can then only add another Filter_Deny entry under
        ' 68047.
        If gaProps.iGAI = 0 Then
            rc = False
            AddHistoryLogEntryFilterRule(67900, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' Picks one assembly-specific custom condition by AssemblyID, each cached through its own
        ' CFNotSet flag. Assemblies 134 and 135 share A134I755Cmto. Any other AssemblyID leaves
        ' the flag False and causes no further denial. For example, AssemblyID 179 evaluates
        ' A179I755Cmto once, and if it is true the part is denied under 68047.
        Dim assemblyConditionMet As Boolean = False
        If AssemblyID = 133 Then
            If winProps.CFNotSet_A133I755Cmto Then
                winProps.CF_A133I755Cmto = CustomCondition("A133I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A133I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A133I755Cmto
        ElseIf AssemblyID = 134 OrElse _
         AssemblyID = 135 Then
            If winProps.CFNotSet_A134I755Cmto Then
                winProps.CF_A134I755Cmto = CustomCondition("A134I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A134I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A134I755Cmto
        ElseIf AssemblyID = 178 Then
            If winProps.CFNotSet_A178I755Cmto Then
                winProps.CF_A178I755Cmto = CustomCondition("A178I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A178I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A178I755Cmto
        ElseIf AssemblyID = 179 Then
            If winProps.CFNotSet_A179I755Cmto Then
                winProps.CF_A179I755Cmto = CustomCondition("A179I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A179I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A179I755Cmto
        ElseIf AssemblyID = 180 Then
            If winProps.CFNotSet_A180I755Cmto Then
                winProps.CF_A180I755Cmto = CustomCondition("A180I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A180I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A180I755Cmto
        ElseIf AssemblyID = 181 Then
            If winProps.CFNotSet_A181I755Cmto Then
                winProps.CF_A181I755Cmto = CustomCondition("A181I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A181I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A181I755Cmto
        ElseIf AssemblyID = 182 Then
            If winProps.CFNotSet_A182I755Cmto Then
                winProps.CF_A182I755Cmto = CustomCondition("A182I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A182I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A182I755Cmto
        ElseIf AssemblyID = 176 Then
            If winProps.CFNotSet_A176I755Cmto Then
                winProps.CF_A176I755Cmto = CustomCondition("A176I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A176I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A176I755Cmto
        ElseIf AssemblyID = 177 Then
            If winProps.CFNotSet_A177I755Cmto Then
                winProps.CF_A177I755Cmto = CustomCondition("A177I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A177I755Cmto = False
            End If
            assemblyConditionMet = winProps.CF_A177I755Cmto
        End If
        If assemblyConditionMet Then
            rc = False
            AddHistoryLogEntryFilterRule(68047, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Excludes the part for series 1 or 18 and keeps it for every other series ID.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case395(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE395(win)
        If winProps.iSeriesID = 1 OrElse _
         winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(67290, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Three independent checks, each able to log its own denial. Any series other than 1 is denied
    ''' under 67412. Series 1 with a "Wood" or "Aluminum Capped Outside" exterior frame is denied
    ''' under 67749. Series 18 is denied under 68276. The net effect is that the part is kept only
    ''' for series 1 with another exterior material, and series 18 produces two log entries (67412
    ''' and 68276).
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case408(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE408(win)
        If winProps.iSeriesID <> 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(67412, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        If (winProps.iSeriesID = 1 AndAlso _
         winProps.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood") OrElse _
         (winProps.iSeriesID = 1 AndAlso _
         winProps.QV2_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") Then
            rc = False
            AddHistoryLogEntryFilterRule(67749, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        If winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(68276, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Both checks can fire for the same window. Series 18 with an interior answer of "Wood" would
    ''' log both 68277 and 69786, and rc ends False either way.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case381(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE381(win)
        If winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(68277, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' An empty or Nothing answer differs from both allowed strings, because VB string
        ' comparison treats Nothing as "". So a window without this answer is denied.
        If winProps.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside" AndAlso _
         winProps.QV2_Frame_InteriorFrameMaterialAnswer <> "Aluminum Interior" Then
            rc = False
            AddHistoryLogEntryFilterRule(69786, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 1 or 18. Every other series ID is denied under 67413.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case406(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE406(win)
        If winProps.iSeriesID <> 1 AndAlso _
         winProps.iSeriesID <> 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(67413, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same series restriction as Case406 (rule 67414), plus a further denial under 85860 for a
    ''' series 18 half door. For example, series 18 with "Half Door (1 Set of Panel)" passes the
    ''' first check and fails the second.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case414(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE414(win)
        If winProps.iSeriesID <> 1 AndAlso _
         winProps.iSeriesID <> 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(67414, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        If winProps.iSeriesID = 18 AndAlso _
         winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
            rc = False
            AddHistoryLogEntryFilterRule(85860, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The part is kept only if AcI755Cpto is true, the base type contains "Sliding" and AcI755CDNO
    ''' is false. The checks do not stop early: AcI755CDNO is still evaluated and logged after an
    ''' earlier denial, so one part can collect several deny entries.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case416(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE416(win)
        If winProps.CFNotSet_AcI755Cpto Then
            winProps.CF_AcI755Cpto = CustomCondition("AcI755Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI755Cpto = False
        End If
        If winProps.CF_AcI755Cpto = False Then
            rc = False
            AddHistoryLogEntryFilterRule(67415, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' OrElse stops before IndexOf when sBasePType is Nothing or empty, so a missing base type
        ' counts as not sliding and is denied.
        If (String.IsNullOrEmpty(winProps.sBasePType) OrElse _
         winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then
            rc = False
            AddHistoryLogEntryFilterRule(67446, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        If winProps.CFNotSet_AcI755CDNO Then
            winProps.CF_AcI755CDNO = CustomCondition("AcI755CDNO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI755CDNO = False
        End If
        If winProps.CF_AcI755CDNO Then
            rc = False
            AddHistoryLogEntryFilterRule(84869, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Assembly 127 needs a left-operating answer and 128 a right-operating one; "Left &amp; Right
    ''' Operating Panels" satisfies both. Other assemblies skip this first rule. Independently,
    ''' series 18 or 1 is always denied under 83589.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case398(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE398(win)
        If (AssemblyID = 127 AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse _
         (AssemblyID = 128 AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") Then
            rc = False
            AddHistoryLogEntryFilterRule(66617, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        If winProps.iSeriesID = 18 OrElse _
         winProps.iSeriesID = 1 Then
            rc = False
            AddHistoryLogEntryFilterRule(83589, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' This is the inverse of the Case398 panel rule. AndAlso binds tighter than OrElse, so the
    ''' condition reads as four (assembly, answer) pairs. Example: AssemblyID 128 with "Left
    ''' Operating Panel (Exterior View)" matches no pair and is kept unless the series is 1 or 18.
    ''' AssemblyID 127 with "Left &amp; Right Operating Panels" matches and is denied under 66618.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case399(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim win As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNPE399(win)
        If AssemblyID = 127 AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" OrElse _
         AssemblyID = 127 AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" OrElse _
         AssemblyID = 128 AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" OrElse _
         AssemblyID = 128 AndAlso _
         winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" Then
            rc = False
            AddHistoryLogEntryFilterRule(66618, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        If winProps.iSeriesID = 1 OrElse _
         winProps.iSeriesID = 18 Then
            rc = False
            AddHistoryLogEntryFilterRule(67736, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter_Deny, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        Return rc
    End Function

#End Region

End Class
