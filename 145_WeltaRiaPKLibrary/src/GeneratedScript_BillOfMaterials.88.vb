' Holds per-case rules that decide whether a part stays in an assembly's bill of materials for a
' window: each method returns True to keep the part and False to exclude it. Each method reads the
' window's answers through a WindowInfo object. Most methods build that object from SourceWindow;
' the R-suffixed variants receive it and a starting result from their caller. The rules are tested
' in sequence. Each rule that matches sets the result to False and records its rule number, the
' assembly and the part through AddHistoryLogEntryFilterRule. Nothing resets the result to True or
' stops early, so one call can log several exclusions; custom conditions are evaluated through
' CustomCondition and cached on the WindowInfo with a paired not-set flag.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "ADDITIONAL_PARTIAL"
#Region "Assembly-Part Filtering Rules"
    ''' <summary>
    ''' Continues case 577 from a result and WindowInfo supplied by the caller instead of starting
    ''' at True. Every rule here only assigns False, so an incoming False always comes back False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case577_R89337(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE577) As Boolean
        ' CustomCondition runs only while the not-set flag is True. Clearing the flag afterwards
        ' makes later checks on the same winProps object reuse the stored result rather than
        ' evaluating the condition again.
        If winProps.CFNotSet_AcI842Cp Then
            winProps.CF_AcI842Cp = CustomCondition("AcI842Cp", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI842Cp = False
        End If

        ' Exclusion fires when the custom condition is False, the opposite polarity of cases 578
        ' and 579, which exclude when their condition is True.
        If Not winProps.CF_AcI842Cp Then
            rc = False
            ' rc is passed after being set to False, so the entry records the excluded outcome
            ' along with the rule number, assembly and part; the -1 arguments are identical in
            ' every call in this class.
            AddHistoryLogEntryFilterRule(82495, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
        End If
        ' Both parts must hold: series 18 with any other material answer, or "Aluminum" on another
        ' series, leaves rc as it was.
        If winProps.iSeriesID = 18 AndAlso winProps.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            rc = False
            AddHistoryLogEntryFilterRule(84310, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
        End If
        ' Assembly 217 is excluded for this case whatever the window answers, and it logs its own
        ' rule number even when an earlier rule already excluded the part.
        If AssemblyID = 217 Then
            rc = False
            AddHistoryLogEntryFilterRule(89442, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Second continuation of case 577; like R89337 it starts from the caller's rc and can only
    ''' lower it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case577_R89339(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE577) As Boolean
        ' The three alternatives reduce to one keep condition: the jamb width is "Other (Jamb
        ' Extension Included)", the extension width is "Custom" and the custom overall width is
        ' greater than 9.75. Example: those two answers with 10.0 keep the part, while exactly
        ' 9.75 falls into the last branch and excludes it, as does any other jamb width answer.
        If Not (winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") OrElse (winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso Not winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "Custom") OrElse (winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV5_Frame_CustomJambOverallWidthFloatValue <= 9.75F) Then
            rc = False
            AddHistoryLogEntryFilterRule(89338, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' The WindowInfo is created anew for each call and released at End With, so the custom
    ''' condition cached on it serves only this call.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case578(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        ' Starts at True, so the part is kept unless a rule below matches.
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE578(SourceWindow)
            If .CFNotSet_AcI1062Cregular Then
                .CF_AcI1062Cregular = CustomCondition("AcI1062Cregular", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI1062Cregular = False
            End If

            ' Here a True custom condition excludes the part, the reverse of R89337.
            If .CF_AcI1062Cregular Then
                rc = False
                AddHistoryLogEntryFilterRule(82529, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
            ' Same series 18 aluminum rule as case 577, logged under this case's own rule number.
            If .iSeriesID = 18 AndAlso .QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
                rc = False
                AddHistoryLogEntryFilterRule(84312, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Mirrors case 578 rule for rule, differing only in the WindowInfo type and the logged rule
    ''' numbers.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case579(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE579(SourceWindow)
            If .CFNotSet_AcI1062Cregular Then
                .CF_AcI1062Cregular = CustomCondition("AcI1062Cregular", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI1062Cregular = False
            End If

            If .CF_AcI1062Cregular Then
                rc = False
                AddHistoryLogEntryFilterRule(82530, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
            If .iSeriesID = 18 AndAlso .QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
                rc = False
                AddHistoryLogEntryFilterRule(84311, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Excludes only on series 18 combined with the half-door answer; every other window keeps the
    ''' part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case530(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE530(SourceWindow)
            If .iSeriesID = 18 AndAlso .QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
                rc = False
                AddHistoryLogEntryFilterRule(85737, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case569(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE569(SourceWindow)
            ' Reduces to keeping the part only when slab material is "Fiberglass", the
            ' manufacturer is "MasterGrain" and the exterior frame material is "Mastergrain
            ' Fiberglass Skin". For example, Fiberglass from any other manufacturer matches the
            ' middle branch and is excluded.
            If Not (.QV2_UnitType_SlabMaterialAnswer = "Fiberglass") OrElse (Not .QV3_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso .QV2_UnitType_SlabMaterialAnswer = "Fiberglass") OrElse (.QV3_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso .QV2_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso Not .QV5_Frame_ExteriorFrameMaterialAnswer = "Mastergrain Fiberglass Skin") Then
                rc = False
                AddHistoryLogEntryFilterRule(76090, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case570(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE570(SourceWindow)
            ' The IsNullOrEmpty guard keeps IndexOf from running on Nothing, so a missing or empty
            ' base type skips the sliding test and is judged by the other two checks alone. A base
            ' type containing "sliding" in any letter case excludes the part even for an Economy
            ' commercial door. Kept only when non-sliding, CommercialDoor and "Economy".
            If (Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse Not (.iPType = ProductTypes.CommercialDoor) OrElse Not (.QV2_UnitType_CommodityDoorAnswer = "Economy") Then
                rc = False
                AddHistoryLogEntryFilterRule(76124, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case571(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE571(SourceWindow)
            ' Any one condition excludes on its own: an ICD base type, series 1 or series 18.
            If .iBasePType = ProductTypes.ICD OrElse .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                rc = False
                AddHistoryLogEntryFilterRule(80326, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case572(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE572(SourceWindow)
            ' Every assembly in this case is excluded unless the lock type answer is exactly "Lift
            ' & Slide Handle".
            If Not (.QV2_Hardware_LockTypeAnswer = "Lift & Slide Handle") Then
                rc = False
                AddHistoryLogEntryFilterRule(80346, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
            ' Applies only to assemblies 130, 131 and 132; any other ID never matches. Assembly
            ' 130 is kept only for the six left or left-and-right answers, 131 only for the six
            ' right or left-and-right answers, and 132 only for the two center-panel answers.
            ' Example: assembly 131 with "Left Operating Panel (Exterior View)" is excluded under
            ' 80352 even if the lock rule passed. A part failing both rules logs two entries.
            If (AssemblyID = 130 AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Screen (Exterior View)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating No Screen" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 131 AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating No Screen" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Screen (Exterior View)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") OrElse (AssemblyID = 132 AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") Then
                rc = False
                AddHistoryLogEntryFilterRule(80352, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Same rules as case 572, here with rule numbers 80470 and 80471.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case573(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE573(SourceWindow)
            If Not (.QV2_Hardware_LockTypeAnswer = "Lift & Slide Handle") Then
                rc = False
                AddHistoryLogEntryFilterRule(80470, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
            ' The assembly 131 list is in a different order but holds the same six answers as case
            ' 572. The terms are all joined by AndAlso, so their order does not change the result.
            If (AssemblyID = 130 AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Screen (Exterior View)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating No Screen" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 131 AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Screen (Exterior View)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating No Screen" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (AssemblyID = 132 AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso Not .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") Then
                rc = False
                AddHistoryLogEntryFilterRule(80471, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Same panel and lock rules as cases 572 and 573, but the answers come from QV2 and QV4
    ''' fields. The panel rule runs first, so its entry is logged before the lock entry when both
    ''' match.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case574(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE574(SourceWindow)
            If (AssemblyID = 130 AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Screen (Exterior View)" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating No Screen" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") OrElse (AssemblyID = 131 AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating No Screen" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Screen (Exterior View)" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels (2LITE)") OrElse (AssemblyID = 132 AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso Not .QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") Then
                rc = False
                AddHistoryLogEntryFilterRule(80475, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
            ' The lock type is read from QV4 here, not QV2 as in cases 572 and 573.
            If Not (.QV4_Hardware_LockTypeAnswer = "Lift & Slide Handle") Then
                rc = False
                AddHistoryLogEntryFilterRule(80477, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case560(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPE560(SourceWindow)
            ' Keeps the part only for the two center-panel answers. Unlike cases 572 to 574, this
            ' applies to every assembly ID, not just 132.
            If Not (.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso Not (.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") Then
                rc = False
                AddHistoryLogEntryFilterRule(74210, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Filter, NonCS_BillOfMaterials.BomHistoryTargets.Exclude)
            End If
        End With
        Return rc
    End Function
#End Region
#End Region 'ADDITIONAL_PARTIAL

End Class
