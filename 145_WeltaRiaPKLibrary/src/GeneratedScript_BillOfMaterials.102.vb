' Decides, for one window and one part in an assembly, whether that part stays in the bill of
' materials; each function returns True to keep the part and False to drop it. Each function wraps
' SourceWindow in its own WindowInfo_WNPE wrapper and reads answers, series, product type or named
' custom conditions from it. It then applies exclusion rules in a fixed order. Each rule that
' matches changes the result and records a history entry through the inherited
' AddHistoryLogEntryFilterRule, using its own leading number. Custom conditions are evaluated
' through CustomCondition only while the wrapper marks them unset, and the result is stored on
' that wrapper. PartID never affects the decision and is only passed on to the history log.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " Assembly_Part Filtering "

    ''' <summary>
    ''' Starts from inclusion and runs three independent exclusion rules in order. Any rule that
    ''' matches sets the result to False and logs its own entry, and nothing sets it back, so one
    ''' part can collect several entries. The first rule drops assembly 127 when the panel answer is
    ''' the left-only text or the left-and-right text, and drops assembly 128 when it is the
    ''' right-only text or the left-and-right text. For example, AssemblyID 128 with "Left Operating
    ''' Panel (Exterior View)" matches none of the four tests and is kept by this rule.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case401(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE401 As New WindowInfo_WNPE401(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        ' The If(condition, 1, 0) = 1 form yields the same Boolean as the condition itself. Each
        ' following line is tried only while no earlier test has matched, so the four lines
        ' together act as an OR.
        ExcludeCondition = If((AssemblyID = 127 AndAlso WindowInfoWNPE401.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)"), 1, 0) = 1
        If Not ExcludeCondition Then ExcludeCondition = If((AssemblyID = 127 AndAlso WindowInfoWNPE401.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels"), 1, 0) = 1
        If Not ExcludeCondition Then ExcludeCondition = If((AssemblyID = 128 AndAlso WindowInfoWNPE401.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)"), 1, 0) = 1
        If Not ExcludeCondition Then ExcludeCondition = If((AssemblyID = 128 AndAlso WindowInfoWNPE401.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels"), 1, 0) = 1
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(66625, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        'Exlcusion Condition Update #2091  Customs Icons 
        ExcludeCondition = WindowInfoWNPE401.iSeriesID = 1
        ' ExcludeCondition was just reassigned from scratch, so the first rule's outcome does not
        ' carry into this series test. Series 1 or 18 excludes.
        If Not ExcludeCondition Then ExcludeCondition = WindowInfoWNPE401.iSeriesID = 18

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(67746, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' Series 21 to 24 form a third rule with its own log entry. A window in series 18
        ' therefore logs only under the second rule.
        ExcludeCondition = WindowInfoWNPE401.iSeriesID = 21
        If Not ExcludeCondition Then ExcludeCondition = WindowInfoWNPE401.iSeriesID = 22
        If Not ExcludeCondition Then ExcludeCondition = WindowInfoWNPE401.iSeriesID = 23
        If Not ExcludeCondition Then ExcludeCondition = WindowInfoWNPE401.iSeriesID = 24

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(88458, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' Assigning to the function name sets the return value; True keeps the part.
        CSAssemblyPartFiltering_Case401 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Keeps the part unless the window's series is 1 or 18. In that case the part is dropped and a
    ''' single exclusion entry is logged. AssemblyID is only forwarded to the log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case403(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE403 As New WindowInfo_WNPE403(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        'Exlcusion Condition Update #2091  Customs Icons 
        ExcludeCondition = WindowInfoWNPE403.iSeriesID = 1
        If Not ExcludeCondition Then ExcludeCondition = WindowInfoWNPE403.iSeriesID = 18

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(67008, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case403 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Applies the series rule in the opposite sense to cases 401 and 403: the part is dropped when
    ''' the series is anything other than 1 or 18. A second rule then also drops it for series 18
    ''' with the half-door answer. Only series 1, and series 18 without the half-door answer, keep
    ''' the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case411(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE411 As New WindowInfo_WNPE411(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        'Exlcusion Condition Update #2091  Customs Icons 
        ExcludeCondition = Not (WindowInfoWNPE411.iSeriesID = 1)
        ' Worked through: series 5 is True from the line above and 5 <> 18, so it is excluded.
        ' Series 18 is True above but fails the <> 18 test, so it is not excluded here. Series 1
        ' is False from the start.
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE411.iSeriesID <> 18), 1, 0) = 1

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(67246, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' This overwrites the previous value rather than combining with it, so the rule is judged
        ' alone. A part already excluded stays excluded, because nothing here sets the result back
        ' to True.
        ExcludeCondition = If((WindowInfoWNPE411.iSeriesID = 18 AndAlso WindowInfoWNPE411.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)"), 1, 0) = 1

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(85738, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case411 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Uses the same series test as the first rule of case 411: the part is kept only for series 1
    ''' or 18, and otherwise it is dropped and one entry is logged. There is no half-door rule here.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case412(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE412 As New WindowInfo_WNPE412(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        'Exlcusion Condition Update #2091  Customs Icons 
        ExcludeCondition = Not (WindowInfoWNPE412.iSeriesID = 1)
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE412.iSeriesID <> 18), 1, 0) = 1

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(67248, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case412 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Two independent exclusion rules apply. The part stays only when the custom condition named
    ''' ICAP499 is True and the frame strip answer is exactly "Polyflex Strip". Failing either drops
    ''' the part, and failing both logs two entries.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case388(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE388 As New WindowInfo_WNPE388(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        ' ******* Exclusion Condition: Extrusion removed as they are being made custom to match quoted pricing ***
        If WindowInfoWNPE388.CFNotSet_ICAP499 Then
            ' CustomCondition is evaluated only while the wrapper's not-set flag is True. Its
            ' Boolean result is stored on the wrapper and the flag is cleared, so a later read
            ' through this wrapper reuses the stored value instead of evaluating again.
            WindowInfoWNPE388.CF_ICAP499 = CustomCondition("ICAP499", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfoWNPE388.CFNotSet_ICAP499 = False
        End If
        ExcludeCondition = Not WindowInfoWNPE388.CF_ICAP499
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(62413, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' Any other answer, including an empty one, counts as not matching and drops the part.
        ExcludeCondition = Not (WindowInfoWNPE388.QV2_Frame_PolyflexStripAnswer = "Polyflex Strip")
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(62423, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case388 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Mirrors case 388, using the custom condition named ICAP500 and its own pair of log numbers.
    ''' The custom condition is evaluated and cached before the strip answer is examined.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case389(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE389 As New WindowInfo_WNPE389(WindowInfo)
        Dim ExcludeCondition As Boolean = False
        ' ******* Exclusion Condition: Extrusion removed as they are being made custom to match quoted pricing ***
        If WindowInfoWNPE389.CFNotSet_ICAP500 Then
            WindowInfoWNPE389.CF_ICAP500 = CustomCondition("ICAP500", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfoWNPE389.CFNotSet_ICAP500 = False
        End If
        ExcludeCondition = Not WindowInfoWNPE389.CF_ICAP500
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(62414, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ExcludeCondition = Not (WindowInfoWNPE389.QV2_Frame_PolyflexStripAnswer = "Polyflex Strip")
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(62424, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case389 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Runs three separate exclusion rules, each logging on its own. They drop the part for door
    ''' products whose transom frame answer is "Welded PVC", for a polyflex answer that is not
    ''' "Polyflex Strip", and for assembly 29 on any product type other than Cladding. The polyflex
    ''' answer here is read from the QV3 property, not from QV2 as in cases 388 and 389.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case385(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE385 As New WindowInfo_WNPE385(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        ExcludeCondition = If((WindowInfoWNPE385.iPType = ProductTypes.Door AndAlso WindowInfoWNPE385.QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC"), 1, 0) = 1
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(62415, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' This rule has no product or assembly test, so every window without the exact "Polyflex
        ' Strip" answer drops the part, whatever the other two rules decide.
        ExcludeCondition = WindowInfoWNPE385.QV3_Frame_PolyflexStripAnswer <> "Polyflex Strip"
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(62425, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' Example: AssemblyID 29 on a Door product excludes. AssemblyID 29 on Cladding, or any
        ' other AssemblyID, leaves this rule unmatched.
        ExcludeCondition = If((AssemblyID = 29 AndAlso WindowInfoWNPE385.iPType <> ProductTypes.Cladding), 1, 0) = 1
        If Not ExcludeCondition Then ExcludeCondition = If((AssemblyID = 29 AndAlso WindowInfoWNPE385.iPType <> ProductTypes.Cladding), 1, 0) = 1

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(65919, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case385 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' First checks the door-panel answer for the exact edge cap and lock block text; the doubled
    ''' quote inside the literal is how VB writes one quote character. It then checks the custom
    ''' condition named AcI621Cdr. Failing either check drops the part and logs an entry.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case391(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE391 As New WindowInfo_WNPE391(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        ExcludeCondition = Not (WindowInfoWNPE391.QV2_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block")
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(66118, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' Uses the same evaluate-once caching: the custom condition runs only while the wrapper
        ' still marks it unset.
        If WindowInfoWNPE391.CFNotSet_AcI621Cdr Then
            WindowInfoWNPE391.CF_AcI621Cdr = CustomCondition("AcI621Cdr", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfoWNPE391.CFNotSet_AcI621Cdr = False
        End If
        ExcludeCondition = Not WindowInfoWNPE391.CF_AcI621Cdr
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(85651, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ExcludeCondition = True
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(88177, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case391 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' First drops the part for series 1 or 18. It then applies a panel-side rule to assemblies 127
    ''' and 128 that accepts four answers each, instead of the two used in case 397.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case396(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE396 As New WindowInfo_WNPE396(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        'Exlcusion Condition Update #2091  Customs Icons 
        ExcludeCondition = WindowInfoWNPE396.iSeriesID = 1
        If Not ExcludeCondition Then ExcludeCondition = WindowInfoWNPE396.iSeriesID = 18

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(69899, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' These four lines form an AND chain: assembly 127 is excluded only when the answer
        ' differs from all four listed texts. Example: AssemblyID 127 with "Left Operating Panel
        ' (Exterior View 3LITE)" fails the second test and is kept. With "Right Operating Panel
        ' (Exterior View)" all four texts differ, so it is excluded.
        ExcludeCondition = If((AssemblyID = 127 AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)"), 1, 0) = 1
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)"), 1, 0) = 1
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)"), 1, 0) = 1
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"), 1, 0) = 1
        ' The 128 chain runs only when the 127 chain did not exclude, and for AssemblyID 128 that
        ' is always the case, because the first chain needs AssemblyID 127. For any other assembly
        ' both chains stay False and the rule never fires.
        If Not ExcludeCondition Then
            ExcludeCondition = If((AssemblyID = 128 AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)"), 1, 0) = 1
            ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)"), 1, 0) = 1
            ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)"), 1, 0) = 1
            ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE396.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"), 1, 0) = 1
        End If
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(66421, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case396 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Follows the same structure as case 396 but with shorter lists and the rules in reverse
    ''' order. The panel rule comes first and accepts only the single-side text or the
    ''' left-and-right text, then the series 1 or 18 rule runs. The order does not change the
    ''' result, since each rule only ever sets it to False, but it does decide the order of the log
    ''' entries.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case397(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE397 As New WindowInfo_WNPE397(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        ExcludeCondition = If((AssemblyID = 127 AndAlso WindowInfoWNPE397.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)"), 1, 0) = 1
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE397.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"), 1, 0) = 1
        If Not ExcludeCondition Then
            ExcludeCondition = If((AssemblyID = 128 AndAlso WindowInfoWNPE397.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)"), 1, 0) = 1
            ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE397.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"), 1, 0) = 1
        End If
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(66596, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        'Exlcusion Condition Update #2091  Customs Icons 
        ExcludeCondition = WindowInfoWNPE397.iSeriesID = 1
        If Not ExcludeCondition Then ExcludeCondition = WindowInfoWNPE397.iSeriesID = 18

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(70791, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case397 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Unlike the other functions here, one rule can restore inclusion. Rules are applied in
    ''' sequence and each matching rule overwrites the result, so the last matching rule decides. A
    ''' mulling method other than "Box to Box - Modular" excludes, a storm-door prep answer of "Yes"
    ''' re-includes and logs FilterIncluded, and then the brickmould rules can exclude again.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case374(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE374 As New WindowInfo_WNPE374(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        'Exclusion Condition Update from user story #1953
        ExcludeCondition = Not (WindowInfoWNPE374.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(74002, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' Although it is stored in ExcludeCondition, a True value here means include. Example: a
        ' non-modular mulling answer first excludes and "Yes" then includes. With the brickmould
        ' answer "Contour PVC Capped Wood Brickmould 2""" neither later rule matches, so the
        ' function returns True and both entries stay in the log.
        ExcludeCondition = WindowInfoWNPE374.QV4_Frame_PrepBrickmouldforStormDoorAnswer = "Yes"
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = True
            Call AddHistoryLogEntryFilterRule(74003, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterIncluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' This AND chain covers four accepted brickmould texts, and the part is dropped unless the
        ' answer equals one of them. It runs after the storm-door rule, so an answer outside the
        ' list excludes even when that rule included.
        ExcludeCondition = Not (WindowInfoWNPE374.QV5_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE374.QV5_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 2"""), 1, 0) = 1
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE374.QV5_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, 1 1/2"""), 1, 0) = 1
        ExcludeCondition = If((ExcludeCondition AndAlso WindowInfoWNPE374.QV5_Frame_BrickmouldorNailFinAnswer <> "Contour PVC Capped Wood Brickmould 2"""), 1, 0) = 1

        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(61265, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        ' "Special BM for Shapes" is also missing from the list above, so such a window matches
        ' both rules and logs two exclusion entries.
        ExcludeCondition = WindowInfoWNPE374.QV5_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes"
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(85338, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case374 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Combines several tests into one exclusion, logged once, as a chain. Each later test runs
    ''' only while nothing earlier has excluded, so the later custom conditions are never evaluated
    ''' once an earlier test excludes. The part is dropped when assembly 13 has an interior frame
    ''' answer other than "PVC Capped Inside", or A11I517C1 holds, or A11I517C2 and A11I481Cas both
    ''' hold, or neither A15I709Cs nor A16I709Cs holds.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case382(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE382 As New WindowInfo_WNPE382(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        ExcludeCondition = If((AssemblyID = 13 AndAlso WindowInfoWNPE382.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside"), 1, 0) = 1
        If Not ExcludeCondition Then
            If WindowInfoWNPE382.CFNotSet_A11I517C1 Then
                WindowInfoWNPE382.CF_A11I517C1 = CustomCondition("A11I517C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE382.CFNotSet_A11I517C1 = False
            End If
            ExcludeCondition = WindowInfoWNPE382.CF_A11I517C1
        End If
        If Not ExcludeCondition Then
            If WindowInfoWNPE382.CFNotSet_A11I517C2 Then
                WindowInfoWNPE382.CF_A11I517C2 = CustomCondition("A11I517C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE382.CFNotSet_A11I517C2 = False
            End If
            ' A11I481Cas is looked up only when A11I517C2 is True, which makes the pair an AND. If
            ' A11I517C2 is False, the chain moves on with ExcludeCondition False.
            ExcludeCondition = WindowInfoWNPE382.CF_A11I517C2
            If ExcludeCondition = True Then
                If WindowInfoWNPE382.CFNotSet_A11I481Cas Then
                    WindowInfoWNPE382.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfoWNPE382.CFNotSet_A11I481Cas = False
                End If
                ExcludeCondition = WindowInfoWNPE382.CF_A11I481Cas
            End If
        End If
        If Not ExcludeCondition Then
            If WindowInfoWNPE382.CFNotSet_A15I709Cs Then
                WindowInfoWNPE382.CF_A15I709Cs = CustomCondition("A15I709Cs", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE382.CFNotSet_A15I709Cs = False
            End If
            ' This is a negated pair: exclusion needs A15I709Cs to be False and then A16I709Cs to
            ' be False. If A15I709Cs is True, the second condition is skipped and the part is
            ' kept. Example: A15 False and A16 True gives Not True = False, so the part is kept.
            ExcludeCondition = Not WindowInfoWNPE382.CF_A15I709Cs
            If ExcludeCondition = True Then
                If WindowInfoWNPE382.CFNotSet_A16I709Cs Then
                    WindowInfoWNPE382.CF_A16I709Cs = CustomCondition("A16I709Cs", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfoWNPE382.CFNotSet_A16I709Cs = False
                End If
                ExcludeCondition = Not WindowInfoWNPE382.CF_A16I709Cs
            End If
        End If
        ' Every branch of the chain ends at this one entry, so the same number is logged whichever
        ' test matched.
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(61628, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case382 = IncludePartAsAResultOfFiltering
    End Function

    ''' <summary>
    ''' Extends the case 382 chain with more conditions. Here A11I517C2 excludes on its own, with no
    ''' partner condition as in case 382. The chain then excludes when A11I517C3 and A11I482Cas both
    ''' hold, or when A11I517C4 and A11I483Cas both hold, and finally applies the same negated
    ''' A15I709Cs/A16I709Cs pair.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case383(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim IncludePartAsAResultOfFiltering As Boolean = True
        Dim WindowInfo As AWindow = SourceWindow
        Dim WindowInfoWNPE383 As New WindowInfo_WNPE383(WindowInfo)
        Dim ExcludeCondition As Boolean = False

        ExcludeCondition = If((AssemblyID = 13 AndAlso WindowInfoWNPE383.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside"), 1, 0) = 1
        If Not ExcludeCondition Then
            If WindowInfoWNPE383.CFNotSet_A11I517C1 Then
                WindowInfoWNPE383.CF_A11I517C1 = CustomCondition("A11I517C1", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE383.CFNotSet_A11I517C1 = False
            End If
            ExcludeCondition = WindowInfoWNPE383.CF_A11I517C1
        End If
        If Not ExcludeCondition Then
            If WindowInfoWNPE383.CFNotSet_A11I517C2 Then
                WindowInfoWNPE383.CF_A11I517C2 = CustomCondition("A11I517C2", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE383.CFNotSet_A11I517C2 = False
            End If
            ExcludeCondition = WindowInfoWNPE383.CF_A11I517C2
        End If
        If Not ExcludeCondition Then
            If WindowInfoWNPE383.CFNotSet_A11I517C3 Then
                WindowInfoWNPE383.CF_A11I517C3 = CustomCondition("A11I517C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE383.CFNotSet_A11I517C3 = False
            End If
            ' Each AND pair evaluates its partner only when the first condition is True. A True
            ' first condition with a False partner leaves ExcludeCondition False, so the chain
            ' continues to the next test.
            ExcludeCondition = WindowInfoWNPE383.CF_A11I517C3
            If ExcludeCondition = True Then
                If WindowInfoWNPE383.CFNotSet_A11I482Cas Then
                    WindowInfoWNPE383.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfoWNPE383.CFNotSet_A11I482Cas = False
                End If
                ExcludeCondition = WindowInfoWNPE383.CF_A11I482Cas
            End If
        End If
        If Not ExcludeCondition Then
            If WindowInfoWNPE383.CFNotSet_A11I517C4 Then
                WindowInfoWNPE383.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE383.CFNotSet_A11I517C4 = False
            End If
            ExcludeCondition = WindowInfoWNPE383.CF_A11I517C4
            If ExcludeCondition = True Then
                If WindowInfoWNPE383.CFNotSet_A11I483Cas Then
                    WindowInfoWNPE383.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfoWNPE383.CFNotSet_A11I483Cas = False
                End If
                ExcludeCondition = WindowInfoWNPE383.CF_A11I483Cas
            End If
        End If
        ' Reached only when every earlier test left ExcludeCondition False. A window that passes
        ' all of them is kept only if A15I709Cs or A16I709Cs is True.
        If Not ExcludeCondition Then
            If WindowInfoWNPE383.CFNotSet_A15I709Cs Then
                WindowInfoWNPE383.CF_A15I709Cs = CustomCondition("A15I709Cs", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfoWNPE383.CFNotSet_A15I709Cs = False
            End If
            ExcludeCondition = Not WindowInfoWNPE383.CF_A15I709Cs
            If ExcludeCondition = True Then
                If WindowInfoWNPE383.CFNotSet_A16I709Cs Then
                    WindowInfoWNPE383.CF_A16I709Cs = CustomCondition("A16I709Cs", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfoWNPE383.CFNotSet_A16I709Cs = False
                End If
                ExcludeCondition = Not WindowInfoWNPE383.CF_A16I709Cs
            End If
        End If
        If ExcludeCondition = True Then
            IncludePartAsAResultOfFiltering = False
            Call AddHistoryLogEntryFilterRule(61629, IncludePartAsAResultOfFiltering, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterExcluded, NonCS_BillOfMaterials.BomHistoryTargets.Part)
        End If
        CSAssemblyPartFiltering_Case383 = IncludePartAsAResultOfFiltering
    End Function

#End Region


End Class
