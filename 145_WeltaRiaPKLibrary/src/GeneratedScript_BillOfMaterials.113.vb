Imports System
Imports System.Math
Imports ZALDETIA.Framework.DataTransferObjects
Imports ZALDETIA.Framework.BusinessObjects
Imports ZALDETIA.Framework.DataAccessInterface
Imports ZALDETIA.Framework.Utilities
Imports ZALDETIA.Framework.Enumerations
Imports ZALDETIA.Framework.InterfaceFramework
Imports ZALDETIA.Framework.BusinessLogic
Imports WeltaRia.Core
Imports WeltaRia.DataTransferObjects
Imports WeltaRia.BusinessObjects
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary
Imports WeltaRia.Enumerations
Imports ZALDETIA.Framework.GlobalProcessing

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


    ''' <summary>
    ''' Called with the rc reached so far. Returns it unchanged unless one of the listed answer
    ''' and assembly combinations matches, in which case the part is excluded and the decision
    ''' is logged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case66_R67723(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE66) As Boolean

        'If Base Type is "Bay" or "Bow" and the Product Type "Series" is E8175 or E8176 and the answer to Screen Option is "One" and the answer to screen side is "Left" then remove the parts associated with group assembly "Mullion-Right Screen"  and vis-a-vis.

        If AssemblyID = 128 AndAlso winProps.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AndAlso winProps.QV5_Screen_ScreenSideAnswer = "Left" Then
        ElseIf AssemblyID = 127 AndAlso winProps.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" AndAlso winProps.QV5_Screen_ScreenSideAnswer = "Right" Then

        ElseIf winProps.QV2_Screen_ScreenOptionAnswer = "No Screen" Then

        ElseIf winProps.QV2_Screen_ScreenOptionAnswer = "None" Then
        ElseIf AssemblyID = 127 AndAlso winProps.iBasePType = WeltaRia.ProductTypes.Bow AndAlso winProps.iSeriesID = 18 Then
        ElseIf AssemblyID = 128 AndAlso winProps.iBasePType = WeltaRia.ProductTypes.Bow AndAlso winProps.iSeriesID = 18 Then

        Else
            ' Every If and ElseIf branch above is empty so that a match falls through to the
            ' exclusion below. Only a combination none of them names reaches this early
            ' return, which leaves rc as passed in and writes no history entry.
            Return rc
        End If

        rc = False
        AddHistoryLogEntryFilterRule(67722, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)

        Return rc

    End Function

    ''' <summary>
    ''' Starts from True (include) and runs four rules in order. Each rule may overwrite rc and
    ''' logs its own history entry when it fires.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case75(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        'If the Base Type is Sliding and CustomCondition AcI 873 C MTO is false then parts from assembly  
        'will  not be included; if CustomCondition ACI 873 C MTO is true then parts from assembly will excluded.

        'If the Base Type is Sliding and CustomCondition AcI 755 C MTO is false then parts from assembly  
        'will  not be included; if CustomCondition ACI 755 C MTO is true then parts from assembly will be included.

        'If the Base Type is Sliding and CustomCondition AcI 755 C GTO is true then parts from assembly  
        'will  be included;

        'If the Base Type is Sliding and CustomCondition AcI 873 C GTO is true then parts from assembly  
        'will  be included;
        'If the Base Type is Sliding/Bypass then remove parts associated with group assembly "Glaze Kit C".

        Dim rc As Boolean = True
        Dim SourceWindow_WNPE75 As AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNPE75(SourceWindow_WNPE75)
        With winProps

            ' IsNullOrEmpty is tested first and OrElse short-circuits, so IndexOf never runs
            ' on a null type. A null or empty base type counts as not containing "Sliding".
            ' The match is a case-insensitive substring, so "Sliding/Bypass" and "sliding"
            ' both count.
            bCondition = String.IsNullOrEmpty(.sBasePType) OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            If bCondition Then
                If .CFNotSet_AcI873CMTO Then
                    ' The result is stored on winProps and the NotSet flag is cleared, so this
                    ' custom condition runs at most once per winProps. Later blocks and
                    ' helpers that share this winProps reuse the stored value. Storing the
                    ' value without clearing the flag would evaluate it again.
                    .CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI873CMTO = False
                End If
                bCondition = Not .CF_AcI873CMTO
            End If
            If bCondition Then
                rc = False
                AddHistoryLogEntryFilterRule(7283, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
            End If

            bCondition = Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
            If bCondition Then
                If .CFNotSet_AcI755CMTO Then
                    .CF_AcI755CMTO = CustomCondition("AcI755CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI755CMTO = False
                End If
                bCondition = Not .CF_AcI755CMTO
            End If
            If bCondition Then
                rc = False
                AddHistoryLogEntryFilterRule(67427, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
            End If

            bCondition = Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
            If bCondition Then
                If .CFNotSet_AcI755CGTO Then
                    .CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI755CGTO = False
                End If
                bCondition = .CF_AcI755CGTO
            End If
            ' When the base type contains "Sliding" and AcI755CGTO is false, this fallback
            ' asks for AcI873Cgto only on a non-Sliding type, so it fails without a call. When
            ' the type is not Sliding, AcI755CGTO was never asked. So for one window at most
            ' one of the two GTO conditions is evaluated here.
            If Not bCondition Then
                bCondition = String.IsNullOrEmpty(.sBasePType) OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
                If bCondition Then
                    If .CFNotSet_AcI873Cgto Then
                        .CF_AcI873Cgto = CustomCondition("AcI873Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI873Cgto = False
                    End If
                    bCondition = .CF_AcI873Cgto
                End If
            End If
            ' rc is overwritten, not combined, so the last rule in this method that fires
            ' decides the result. An inclusion here undoes the exclusions logged above, and
            ' the AcI773C0 exclusion below can undo this inclusion. Keep the blocks in this
            ' order.
            If bCondition Then
                rc = True
                AddHistoryLogEntryFilterRule(84866, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
            End If

            bCondition = Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
            If bCondition Then
                If .CFNotSet_AcI773C0 Then
                    .CF_AcI773C0 = CustomCondition("AcI773C0", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI773C0 = False
                End If
                bCondition = .CF_AcI773C0
            End If
            If bCondition Then
                rc = False
                AddHistoryLogEntryFilterRule(67901, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
            End If

        End With

        Return rc

    End Function

    ''' <summary>
    ''' The first two rules set rc, then the last block hands that rc to R67435, which may
    ''' override it. winProps is passed along so the custom conditions already cached here are
    ''' not evaluated again.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case76(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        'If the Base Type is Slider then parts from assembly "Glazing MTO" will not be included if  
        'CustomCondition AcI 873 C MTO is false and parts from assembly "Glazing MTO" will be included
        ' if CustomCondition AcI 873 C MTO is true.  See NOTE 1

        'If the Base Type is Slider then parts from assembly  "Glazing GTO" will be included if  
        'CustomCondition AcI 755 C MTO and AcI 755 C GTO (GB ) is true.  

        'If the Base Type is Slider then parts from assembly  "Glazing GTO" will be included if  
        'CustomCondition AcI 873 C MTO is true. 
        'See NOTE 1

        'If the Base Type is Slider then parts from assembly  "Glazing GTO" will be included if  
        'CustomCondition AcI 873 C GTO is true. 

        Dim rc As Boolean = True
        Dim SourceWindow_WNPE76 As AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNPE76(SourceWindow_WNPE76)
        With winProps

            bCondition = String.IsNullOrEmpty(.sPType) OrElse .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            If bCondition Then
                If .CFNotSet_AcI873CMTO Then
                    .CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI873CMTO = False
                End If
                bCondition = Not .CF_AcI873CMTO
            End If
            If bCondition Then
                rc = False
                AddHistoryLogEntryFilterRule(7280, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
            End If

            bCondition = String.IsNullOrEmpty(.sPType) OrElse .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            If bCondition Then
                If .CFNotSet_AcI873Cgto Then
                    .CF_AcI873Cgto = CustomCondition("AcI873Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI873Cgto = False
                End If
                bCondition = .CF_AcI873Cgto
            End If
            If bCondition Then
                rc = True
                AddHistoryLogEntryFilterRule(90094, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
            End If

            bCondition = Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
            If bCondition Then
                rc = CSAssemblyPartFiltering_Case76_R67435(SourceWindow, AssemblyID, PartID, rc, winProps)
            End If

        End With

        Return rc

    End Function


    ''' <summary>
    ''' AcI755CMTO is evaluated with no type test of its own; the caller only reaches here when
    ''' sBasePType contains "Sliding". A false result excludes the part. A true AcI755CGTO then
    ''' re-includes it, because that block runs second and overwrites rc.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case76_R67435(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE76) As Boolean

        If winProps.CFNotSet_AcI755CMTO Then
            winProps.CF_AcI755CMTO = CustomCondition("AcI755CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI755CMTO = False
        End If
        Dim bCondition As Boolean = Not winProps.CF_AcI755CMTO
        If bCondition Then
            rc = False
            AddHistoryLogEntryFilterRule(67432, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
        End If

        bCondition = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If bCondition Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            bCondition = winProps.CF_AcI755CGTO
        End If
        If bCondition Then
            rc = True
            AddHistoryLogEntryFilterRule(84868, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' The non-Sliding rules run first. For a Sliding base type, the rc reached so far then
    ''' goes through R70347, which can exclude and then pass on to the series helpers.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case77(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        'If the Base Type is Sliding/Bypass then remove parts associated with group assembly "Glaze Kit C".

        'If the Base Type is Slider and CustomCondition AcI 873 C MTO is true then parts from group assembly
        'Glazing MTO" will be not included; if CustomCondition AcI 873 C MTO is false parts from group assembly 
        'Glazing MTO" will be included.

        'If the Base Type is Slider and CustomCondition AcI 873 C GTO is true then parts from assembly  "Glazing GTO" 
        'will  be included 

        'If the Base Type is Slider 
        'CustomCondition AcI 755 C MTO is true then parts from group assembly "Glazing MTO" will not be included;
        'If the Base Type is Slider and CustomCondition AcI 755 C MTO is false then parts from group assembly
        'Glazing MTO" will be included.

        'If the Base Type is Slider and Slider Series is 1 or 18 and CustomCondition AcI 755 C GTO (GD) is true then parts from 
        'assembly  "Glazing GTO" will be included, otherwise they will not be included.

        'If the Base Type is Slider and Slider Series is not 1 or 18 and CustomCondition AcI 755 C GTO (GD) is true then parts from 
        'assembly  "Glazing GTO" will be included, otherwise they will not be included.
        'See NOTE 1

        'NOTE 1 - If the Answer to Glazing  Method is Thermo Exterior & Interior and the assembly name contains Exterior row, then
        'condition Acl 755 GTO is true, other wise false.  If the Answer to Glazing  Method is Thermo Exterior & Interior and the 
        'assembly name contains Interior row, then true, otherwise false.

        Dim rc As Boolean = True
        Dim SourceWindow_WNPE77 As AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNPE77(SourceWindow_WNPE77)
        With winProps

            bCondition = String.IsNullOrEmpty(.sBasePType) OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            If bCondition Then
                If .CFNotSet_AcI873CMTO Then
                    .CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI873CMTO = False
                End If
                bCondition = Not .CF_AcI873CMTO
            End If
            If bCondition Then
                rc = False
                AddHistoryLogEntryFilterRule(7287, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
            End If

            bCondition = String.IsNullOrEmpty(.sBasePType) OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            If bCondition Then
                If .CFNotSet_AcI873Cgto Then
                    .CF_AcI873Cgto = CustomCondition("AcI873Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI873Cgto = False
                End If
                bCondition = .CF_AcI873Cgto
            End If
            If bCondition Then
                rc = True
                AddHistoryLogEntryFilterRule(90097, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
            End If

            bCondition = Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
            If bCondition Then
                rc = CSAssemblyPartFiltering_Case77_R70347(SourceWindow, AssemblyID, PartID, rc, winProps)
            End If

        End With

        Return rc

    End Function

    ''' <summary>
    ''' Order matters here. The AcI755CMTO and AcI773C0 exclusions come before the series
    ''' helpers, and those helpers only ever set rc to True, so a GTO inclusion there overrides
    ''' both exclusions.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case77_R70347(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE77) As Boolean

        Dim bCondition As Boolean = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If bCondition Then
            If winProps.CFNotSet_AcI755CMTO Then
                winProps.CF_AcI755CMTO = CustomCondition("AcI755CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CMTO = False
            End If
            bCondition = Not winProps.CF_AcI755CMTO
        End If
        If bCondition Then
            rc = False
            AddHistoryLogEntryFilterRule(67426, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
        End If

        bCondition = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If bCondition Then
            If winProps.CFNotSet_AcI773C0 Then
                winProps.CF_AcI773C0 = CustomCondition("AcI773C0", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI773C0 = False
            End If
            bCondition = winProps.CF_AcI773C0
        End If
        If bCondition Then
            rc = False
            AddHistoryLogEntryFilterRule(67899, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
        End If

        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = CSAssemblyPartFiltering_Case77_R85492(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        ' Not binds looser than =, so this reads Not (iSeriesID = 1) AndAlso iSeriesID <> 18.
        ' It is the exact complement of the test above, so exactly one of the two series
        ' helpers runs. Example: series 18 goes only to R85492, and series 5 goes only to
        ' R85493.
        If Not winProps.iSeriesID = 1 AndAlso winProps.iSeriesID <> 18 Then
            rc = CSAssemblyPartFiltering_Case77_R85493(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' The exterior and interior tests are independent, so "Thermo Exterior &amp; Interior" can
    ''' pass both and call both helpers. Each helper only includes, so calling both gives the
    ''' same result as calling one.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case77_R85492(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE77) As Boolean

        Dim bCondition As Boolean = winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' Only one of the three answers can equal the glazing method, so at most one branch
        ' asks the exterior condition. The cache keeps it to one call per winProps even when
        ' the interior test below also runs.
        If Not bCondition Then
            bCondition = winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If bCondition Then
            rc = CSAssemblyPartFiltering_Case77_R85494(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        bCondition = winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not bCondition Then
            bCondition = winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo"
            If bCondition Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bCondition Then
            rc = CSAssemblyPartFiltering_Case77_R85496(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Only ever sets rc to True. When the base type is not Sliding, or AcI755CGTO is false,
    ''' the incoming rc is returned unchanged. R85496 and R85493 follow the same logic and
    ''' differ only in the rule number they log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case77_R85494(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE77) As Boolean

        Dim bCondition As Boolean = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If bCondition Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            bCondition = winProps.CF_AcI755CGTO
        End If
        If bCondition Then
            rc = True
            AddHistoryLogEntryFilterRule(84871, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Same logic as R85494; it logs rule 85495 when it includes.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case77_R85496(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE77) As Boolean

        Dim bCondition As Boolean = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If bCondition Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            bCondition = winProps.CF_AcI755CGTO
        End If
        If bCondition Then
            rc = True
            AddHistoryLogEntryFilterRule(85495, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Same logic as R85494, used for series other than 1 and 18; it logs rule 85491 when it
    ''' includes.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case77_R85493(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE77) As Boolean

        Dim bCondition As Boolean = Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If bCondition Then
            If winProps.CFNotSet_AcI755CGTO Then
                winProps.CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CGTO = False
            End If
            bCondition = winProps.CF_AcI755CGTO
        End If
        If bCondition Then
            rc = True
            AddHistoryLogEntryFilterRule(85491, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
        End If

        Return rc

    End Function

    Private Function CSAssemblyPartFiltering_Case50(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        'If the answer to screen option is no screen then remove parts associated with assembly Aluminum Retainer Finger PL Wood Bead

        'If the answer to screen option is no screen then remove parts associated with assembly PVC Retainer Finger Plate PL Wood Bead

        'If the answer to screen option is no screen then remove parts associated with assembly Mullion Screen C PL

        'if the answer to the Screen option is No Screen then remove parts associated with assembly Fiberglass Insect Screen C PL

        Dim rc As Boolean = True
        Dim SourceWindow_WNPE50 As AWindow = SourceWindow
        With New WindowInfo_WNPE50(SourceWindow_WNPE50)

            If .QV2_Screen_ScreenOptionAnswer = "No Screen" Then
            ElseIf .QV2_Screen_ScreenOptionAnswer = "None" Then
            ' "Unanswered" is treated like an explicit no-screen answer, so a window whose
            ' screen question was never answered also loses these parts.
            ElseIf .QV2_Screen_ScreenOptionAnswer = "Unanswered" Then

            Else
                ' Any other screen answer keeps the part and writes no history entry.
                Return rc
            End If

            rc = False
            AddHistoryLogEntryFilterRule(49951, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)

        End With

        Return rc

    End Function

    Private Function CSAssemblyPartFiltering_Case54(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        'If the answer to interior frame material is not "PVC capped inside," then remove parts associated with assembly
        'Remodel Interior PL Option Part C 1 3/4 Screen 

        Dim rc As Boolean = True
        Dim SourceWindow_WNPE54 As AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNPE54(SourceWindow_WNPE54)
        With winProps

            ' This exclusion applies to every assembly. The block below can then re-include
            ' the part for assemblies 29, 48 and 49 only, because it overwrites rc after this
            ' one.
            If Not .QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
                rc = False
                AddHistoryLogEntryFilterRule(72674, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)

            End If

            'Case 3413 - Include Part 52720A
            bCondition = AssemblyID = 29
            ' Each assembly ID is paired with its own custom condition, and a condition is
            ' only evaluated for its own ID. For any other ID, bCondition stays False and the
            ' result of the frame test stands. Example: assembly 48 evaluates only A11I482Cas.
            If bCondition Then
                If .CFNotSet_A11I481Cas Then
                    .CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I481Cas = False
                End If
                bCondition = .CF_A11I481Cas
            End If
            If Not bCondition Then
                bCondition = AssemblyID = 48
                If bCondition Then
                    If .CFNotSet_A11I482Cas Then
                        .CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I482Cas = False
                    End If
                    bCondition = .CF_A11I482Cas
                End If
            End If
            If Not bCondition Then
                bCondition = AssemblyID = 49
                If bCondition Then
                    If .CFNotSet_A11I483Cas Then
                        .CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I483Cas = False
                    End If
                    bCondition = .CF_A11I483Cas
                End If
            End If
            If bCondition Then
                rc = True
                AddHistoryLogEntryFilterRule(69442, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert_assembly_for_window, BomHistoryTargets.Part)
            End If

        End With

        Return rc

    End Function

    Private Function CSAssemblyPartFiltering_Case56(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        'Version Control Id: 56
        'If the answer to the interior frame material = PVC Capped Inside or the answer to exterior frame material is 
        'Non-Standard Color Whitewood then remove parts associated with assembly Remodel Interior PL Option Part D 1 3/4 
        'Screen 

        Dim rc As Boolean = True
        Dim SourceWindow_WNPE56 As AWindow = SourceWindow
        Dim bCondition As Boolean
        Dim winProps As New WindowInfo_WNPE56(SourceWindow_WNPE56)
        With winProps

            ' This is the inverse of the inclusion in Case54. For assemblies 29, 48 and 49,
            ' the part is excluded when that assembly's own condition is false. Any other
            ' assembly always returns True.
            bCondition = AssemblyID = 29
            If bCondition Then
                If .CFNotSet_A11I481Cas Then
                    .CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I481Cas = False
                End If
                ' When the condition is true, bCondition becomes False and the assembly 48 and
                ' 49 tests below still run. They fail on the ID, so no further condition is
                ' evaluated.
                bCondition = Not .CF_A11I481Cas
            End If
            If Not bCondition Then
                bCondition = AssemblyID = 48
                If bCondition Then
                    If .CFNotSet_A11I482Cas Then
                        .CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I482Cas = False
                    End If
                    bCondition = Not .CF_A11I482Cas
                End If
            End If
            If Not bCondition Then
                bCondition = AssemblyID = 49
                If bCondition Then
                    If .CFNotSet_A11I483Cas Then
                        .CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I483Cas = False
                    End If
                    bCondition = Not .CF_A11I483Cas
                End If
            End If
            If bCondition Then
                rc = False
                AddHistoryLogEntryFilterRule(50187, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Do_not_include_modified_for_part_in_assembly, BomHistoryTargets.Part)
            End If

        End With

        Return rc

    End Function

End Class
