' Holds bill-of-materials filter rules that decide whether an assembly or part applies, by reading
' answers from the first window in the shared common data. Each rule returns True unless its
' condition matches. When it matches, it returns False and logs a history entry with a rule
' number. CSMullAssemblyFiltering picks a mull rule by assembly ID. The two wrapping part rules
' compare the series with the exterior frame material answer.
Imports WeltaRia
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Framework.AdvancedWindowCalculations
Imports [Interface]
Imports WeltaRia.PKSharedUtilities
Imports ZALDETIA.DataLayer.PKClassLibraryExtensions
Imports System.Math
Imports ZALDETIA.PD.Common

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


    Private Function CSWrappingAssemblyPartFiltering_Case405( _
        ByVal SourceCommon As MIREVELCommon, _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer _
    ) As Boolean
        Dim ReturnValue As Boolean = True

        ' When the common data has no windows, the wrapper below is built from Nothing.
        Dim SourceWindow As AWindow = Nothing
        If SourceCommon.Windows.Count > 0 Then
            SourceWindow = SourceCommon.Windows.Item(0)
        End If
        Dim SrcWindow As WindowInfo_WRPE405 = New WindowInfo_WRPE405(SourceWindow)

        ' Only series 1 can be excluded here. For example, series 1 with "PVC" returns False,
        ' while series 2 passes whatever its material.
        If (CBool(If((SrcWindow.iSeriesID = 1) AndAlso (SrcWindow.QV2_Frame_ExteriorFrameMaterialAnswer <> "Aluminum Capped Outside"), 1, 0))) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(67244, CStr(ReturnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterApplicability, BomHistoryTargets.parts)
        End If

        Return ReturnValue
    End Function

    Private Function CSWrappingAssemblyPartFiltering_Case283( _
        ByVal SourceCommon As MIREVELCommon, _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer _
    ) As Boolean
        Dim ReturnValue As Boolean = True

        Dim SourceWindow As AWindow = Nothing
        If SourceCommon.Windows.Count > 0 Then
            SourceWindow = SourceCommon.Windows.Item(0)
        End If
        Dim SrcWindow As WindowInfo_WRPE283 = New WindowInfo_WRPE283(SourceWindow)

        ' This is the mirror of case 405: in series 1, only a "PVC" exterior frame keeps the part.
        If (CBool(If((SrcWindow.iSeriesID = 1) AndAlso (SrcWindow.QV2_Frame_ExteriorFrameMaterialAnswer <> "PVC"), 1, 0))) Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(67245, CStr(ReturnValue), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterApplicability, BomHistoryTargets.parts)
        End If

        Return ReturnValue
    End Function
    Public Overrides Function CSMullAssemblyFiltering(ByVal SourceMull As WeltaRia.Mull, ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnValue As Boolean = True

        'Verify the Objects
        If SourceMull Is Nothing Then Return ReturnValue
        ' If either object is missing, the check is skipped and the mull assembly is kept.
        If SourceCommon Is Nothing Then Return ReturnValue

        ' Only assembly 161 has a rule, so any other ID returns True.
        Select Case AssemblyID
            Case 161 : ReturnValue = CSMullAssemblyFiltering_Case161(SourceMull, SourceCommon, AssemblyID)
        End Select
        Return ReturnValue
    End Function

    Private Function CSMullAssemblyFiltering_Case161( _
        ByVal SourceMull As WeltaRia.Mull, _
        ByVal SourceCommon As MIREVELCommon, _
        ByVal AssemblyID As Integer _
    ) As Boolean
        Dim ReturnValue As Boolean = True

        Dim SourceWindow As AWindow = Nothing
        If SourceCommon.Windows.Count > 0 Then
            SourceWindow = SourceCommon.Windows.Item(0)
        End If
        Dim SrcWindow As WindowInfo_MLAE161 = New WindowInfo_MLAE161(SourceWindow)

        'Check to see if the Filter Applies.
        If SrcWindow.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
            ReturnValue = False
            ' The logged rule number is 67759 - 9948 = 57811.
            AddHistoryLogEntryFilterRule(67759 - 9948, CStr(ReturnValue), AssemblyID, -1, -1, -1, BomHistoryActions.FilterApplicability, BomHistoryTargets.mulls)
        End If

        'Check to see if the Filter Applies.
        If True Then
            ' This block always runs, so every mull gets False and rule 57834 (67782 - 9948) is
            ' logged. A method other than "Box to Box - Modular" logs both entries.
            ReturnValue = False
            AddHistoryLogEntryFilterRule(67782 - 9948, CStr(ReturnValue), AssemblyID, -1, -1, -1, BomHistoryActions.FilterApplicability, BomHistoryTargets.mulls)
        End If

        Return ReturnValue
    End Function

End Class
