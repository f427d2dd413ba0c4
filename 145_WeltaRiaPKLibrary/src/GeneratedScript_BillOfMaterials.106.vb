' Decides, for one window configuration, whether a given part of a given assembly stays in the
' bill of materials. Each CSAssemblyPartFiltering_Case method wraps the source window in its own
' WindowInfo_WNPE view and reads series IDs, the product type or question answers from it. It
' returns True to keep the part or False to exclude it. Every exclusion also calls
' AddHistoryLogEntryFilterRule with a rule number, the assembly and part IDs, the Excluded action
' and the AssemblyPart target, so the history records why the part was dropped. The methods share
' no state with one another, and each starts from True and runs its checks in order.
#Region ""
Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataServices
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports WeltaRia
Imports WeltaRia.PKLibrary.WindowFilter
Imports WeltaRia.PKLibrary.PathFilter
#End Region


''' <summary>
''' Class GeneratedScript_BillOfMaterials.
''' </summary>
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the part only when the garden door model answer is exactly one of four values. For
    ''' example, "Round Top" keeps it, while any other answer, such as "Arched", excludes it under
    ''' rule 68665. The comparison is case-sensitive text equality.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case315(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        ' Result starts as keep, and a check can only move it to False, never back. So the
        ' returned value is the AND of all checks in the method.
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE315(SW)

        If (win.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso win.QV2_Garden_DoorModelAnswer <> "Round Top" AndAlso win.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso win.QV2_Garden_DoorModelAnswer <> "Embossed") Then
            Result = False
            ' Result is set to False before this call, so the log entry always receives False for
            ' the exclusion it records.
            AddHistoryLogEntryFilterRule(68665, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Same four allowed models as Case315, listed in a different order. AndAlso order does not
    ''' change the outcome here, so only the logged rule number 68664 and the WindowInfo_WNPE316
    ''' view differ.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case316(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE316(SW)

        If (win.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso win.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso win.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso win.QV2_Garden_DoorModelAnswer <> "Round Top") Then
            Result = False
            AddHistoryLogEntryFilterRule(68664, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Same four-model allowlist again, logged as rule 68663 and read through WindowInfo_WNPE312.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case312(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE312(SW)

        If (win.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso win.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso win.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso win.QV2_Garden_DoorModelAnswer <> "Round Top") Then
            Result = False
            AddHistoryLogEntryFilterRule(68663, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Two independent checks, and the second runs even after the first has excluded the part. A
    ''' window with series 18 and "Left &amp; Right Operating Panels" logs both 67801 and 69379 and
    ''' returns False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case301(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE301(SW)

        If (win.iSeriesID = 1 OrElse win.iSeriesID = 18) Then
            Result = False
            AddHistoryLogEntryFilterRule(67801, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        If (win.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" OrElse win.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" OrElse win.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") Then
            Result = False
            AddHistoryLogEntryFilterRule(69379, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Reads nothing from the window and excludes the part on every call, logging rule 61438.
    ''' SourceWindow is accepted only to match the shared signature.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case320(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        If (True) Then
            Result = False
            AddHistoryLogEntryFilterRule(61438, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Unconditional exclusion like Case320, logged as rule 61439.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case321(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        If (True) Then
            Result = False
            AddHistoryLogEntryFilterRule(61439, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Unconditional exclusion like Case320, logged as rule 61437.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case322(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        If (True) Then
            Result = False
            AddHistoryLogEntryFilterRule(61437, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case294(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE294(SW)

        ' Series 1 is excluded only when the exterior frame material is not "PVC". So series 1
        ' with "PVC" is kept, series 1 with any other material is excluded, and series 18, 19, 21,
        ' 22, 23 and 24 are excluded regardless of material.
        If (win.iSeriesID = 19 OrElse win.iSeriesID = 24 OrElse win.iSeriesID = 18 OrElse (win.iSeriesID = 1 AndAlso win.QV2_Frame_ExteriorFrameMaterialAnswer <> "PVC") OrElse win.iSeriesID = 23 OrElse win.iSeriesID = 21 OrElse win.iSeriesID = 22) Then
            Result = False
            AddHistoryLogEntryFilterRule(60824, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case308(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE308(SW)

        If (win.iSeriesID = 18) Then
            Result = False
            AddHistoryLogEntryFilterRule(60757, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        ' Second independent check. An accessory base product type excludes the part even when the
        ' series is not 18, and a series-18 accessory logs both 60757 and 72472.
        If (win.iBasePType = ProductTypes.Accessory) Then
            Result = False
            AddHistoryLogEntryFilterRule(72472, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case291(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE291(SW)

        If (win.iSeriesID = 1 OrElse win.iSeriesID = 18) Then
            Result = False
            AddHistoryLogEntryFilterRule(67247, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case281(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE281(SW)

        ' Either series 18 or an "All PVC Sill" answer alone is enough to exclude. The following
        ' check adds series 21 to 24 under a separate rule number 89112.
        If (win.iSeriesID = 18 OrElse win.QV2_Frame_SillTypeAnswer = "All PVC Sill") Then
            Result = False
            AddHistoryLogEntryFilterRule(68278, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        If (win.iSeriesID = 21 OrElse win.iSeriesID = 22 OrElse win.iSeriesID = 23 OrElse win.iSeriesID = 24) Then
            Result = False
            AddHistoryLogEntryFilterRule(89112, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case303(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE303(SW)

        If (win.iSeriesID = 1 OrElse win.iSeriesID = 18) Then
            Result = False
            AddHistoryLogEntryFilterRule(69271, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case302(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE302(SW)

        ' The first check keeps the part only when the series is 5 or 21 AND the panel answer is
        ' one of the two "(Exterior View)" values. Series 5 with "Left Operating Panel (Exterior
        ' View)" passes, while series 5 with "Left & Right Operating Panels" is excluded. Series 1
        ' fails this check and the next one, so it logs 69366 and 67800.
        If ((win.iSeriesID <> 5 AndAlso win.iSeriesID <> 21) OrElse (win.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso win.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)")) Then
            Result = False
            AddHistoryLogEntryFilterRule(69366, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        If (win.iSeriesID = 1 OrElse win.iSeriesID = 18) Then
            Result = False
            AddHistoryLogEntryFilterRule(67800, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case324(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE324(SW)

        ' Any sill answer other than exactly "Aluminum Sill" excludes the part.
        If (win.QV2_Frame_SillTypeAnswer <> "Aluminum Sill") Then
            Result = False
            AddHistoryLogEntryFilterRule(67444, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case297(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE297(SW)

        ' Each doubled quote inside the literals is one quote character, so the compared text is 1
        ' 1/4 followed by an inch mark. Only those two sill extension answers keep the part.
        If (win.QV2_Frame_AnodizedSillExtensionAnswer <> "1 1/4"" Anodized Sill Extension" AndAlso win.QV2_Frame_AnodizedSillExtensionAnswer <> "1 1/4"" Anodized Sill Extension - Loose") Then
            Result = False
            AddHistoryLogEntryFilterRule(80047, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case39(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE39(SW)

        ' Allowlist of three unit types. "Glass Only" or any other answer excludes the part under
        ' rule 73482.
        If (win.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso win.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso win.QV2_UnitType_UnitTypeAnswer <> "Frame Extensions") Then
            Result = False
            AddHistoryLogEntryFilterRule(73482, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case43(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE43(SW)

        ' The first check passes only for series 5, 6, 18 or 21, or for series 23 and 24 when
        ' branding is "Nuance". Series 24 with branding "Nuance" is kept, while series 24 with any
        ' other branding, or a series such as 1, is excluded under rule 69681.
        If ((win.iSeriesID <> 6 AndAlso win.iSeriesID <> 5 AndAlso win.iSeriesID <> 18 AndAlso win.iSeriesID <> 21 AndAlso win.iSeriesID <> 24 AndAlso win.iSeriesID <> 23) OrElse (win.iSeriesID = 24 AndAlso win.QV2_UnitType_ProductBrandingAnswer <> "Nuance") OrElse (win.iSeriesID = 23 AndAlso win.QV2_UnitType_ProductBrandingAnswer <> "Nuance")) Then
            Result = False
            AddHistoryLogEntryFilterRule(69681, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        ' Independent of the series check, a "Renaissance" screen handle model excludes the part
        ' under rule 74206.
        If (win.QV4_Screen_ScreenHandleModelAnswer = "Renaissance") Then
            Result = False
            AddHistoryLogEntryFilterRule(74206, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case148(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE148(SW)

        ' Five allowed sidelite answers. "53" and "64" are compared as text, so they must match
        ' those exact strings.
        If (win.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "1/2 Lite" AndAlso win.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "3/4 Lite" AndAlso win.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "53" AndAlso win.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "64" AndAlso win.QV2_UnitType_DirectSetSideliteOptionsAnswer <> "Other") Then
            Result = False
            AddHistoryLogEntryFilterRule(58989, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case138(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE138(SW)

        ' The custom condition is evaluated at most once per WindowInfo instance. The CFNotSet
        ' flag is cleared after the CF value is stored, so repeated reads on this win reuse the
        ' result instead of calling CustomCondition again.
        If win.CFNotSet_AcI877Cmto Then
            win.CF_AcI877Cmto = CustomCondition("AcI877Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            win.CFNotSet_AcI877Cmto = False
        End If

        ' The part is excluded when the first custom condition is False.
        If (Not win.CF_AcI877Cmto) Then
            Result = False
            AddHistoryLogEntryFilterRule(70552, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        ' The second custom condition is evaluated only when the series is 20, acting as a
        ' hand-written short circuit. For series 20 with the condition False, the part is excluded
        ' under rule 70680. For any other series, CustomCondition is never called for AcI873CMTO.
        Dim Condition As Boolean = (win.iSeriesID = 20)
        If Condition Then
            If win.CFNotSet_AcI873CMTO Then
                win.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                win.CFNotSet_AcI873CMTO = False
            End If
            Condition = Not win.CF_AcI873CMTO
        End If

        If (Condition) Then
            Result = False
            AddHistoryLogEntryFilterRule(70680, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case259(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE259(SW)

        ' Only the "Glass Only" unit type excludes the part, and every other answer keeps it.
        If (win.QV2_UnitType_UnitTypeAnswer = "Glass Only") Then
            Result = False
            AddHistoryLogEntryFilterRule(79787, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case262(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        ' Unconditional exclusion, logged as rule 61312.
        If (True) Then
            Result = False
            AddHistoryLogEntryFilterRule(61312, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case264(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        Dim SW As WeltaRia.AWindow = SourceWindow
        Dim win As New WindowInfo_WNPE264(SW)

        ' Same rule as Case259 through the WNPE264 view, logged as rule 79790.
        If (win.QV2_UnitType_UnitTypeAnswer = "Glass Only") Then
            Result = False
            AddHistoryLogEntryFilterRule(79790, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function


    Private Function CSAssemblyPartFiltering_Case261(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim Result As Boolean = True

        ' Unconditional exclusion, logged as rule 84670.
        If (True) Then
            Result = False
            AddHistoryLogEntryFilterRule(84670, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.Excluded, BomHistoryTargets.AssemblyPart)
        End If

        Return Result
    End Function

End Class
