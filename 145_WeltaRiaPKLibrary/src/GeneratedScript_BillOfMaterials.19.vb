' Assembly filtering rules for bill-of-materials generation: each CaseNNN entry method wraps the
' source window in its matching WindowInfo type, tests the configuration answers it exposes, and
' returns True to keep the assembly or False to drop it. Every exclusion sets rc to False first
' and then calls AddHistoryLogEntryFilterRule with the Filter action and Assembly target, so the
' logged result is always False. The _R helpers receive the running rc and the already built
' winProps instead of creating their own, and they either return rc unchanged or return False, so
' a helper can never re-include an assembly. Separate If blocks inside one method are not chained,
' so one assembly can produce more than one history entry.
#Const bGraphicsLibrary = True
Option Strict Off

Imports ZALDETIA.BOM
Imports ZALDETIA.Fabrication
Imports ZALDETIA.ProgressDialog
Imports ZALDETIA.DataModel
Imports ZALDETIA.ManufacturingParts
Imports ZALDETIA.ManufacturingLogic
Imports ZALDETIA.Tools
Imports WeltaRia.FabLibrary
''''''''TELVOTRO Custom Code Start CUSTOM NAMESPACE Imports '''''''''''''''''
''''''''TELVOTRO Custom Code End CUSTOM NAMESPACE Imports '''''''''''''''''
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Filtering Methods"


#Region "Assembly Filtering"


    ''''''''TELVOTRO Custom Code Start BeforeAssemblyFilter22 '''''''''''''''''
#Region "CSAssemblyFiltering_Case216_R89088 Accepts WindowInfo_WNAE216 As a parameter"

    ''' <summary>
    ''' Returns False when the jamb width is anything but "Other (Jamb Extension Included)", or when
    ''' it is Other and the extension is 9 1/4", 9 3/4", or Custom with an overall width of 9.75 or
    ''' less; otherwise it returns the incoming rc. For example, Custom at 10.5 keeps rc, while
    ''' Custom at exactly 9.75 is excluded because the comparison is inclusive.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case216_R89088(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE216) As Boolean


        ''''''''''''''''  All Versions  ''''''''''''''''''''''''''''
        If (Not winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") OrElse ((winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV3_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)")) OrElse ((winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV3_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)")) OrElse ((winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV3_Frame_OtherJambExtensionWidthAnswer = "Custom") AndAlso (winProps.QV4_Frame_CustomJambOverallWidthFloatValue <= 9.75F)) Then

            'Exclude
            rc = False
            ' rc is already False here, so the history entry records the exclusion rather than the
            ' incoming value.
            AddHistoryLogEntryFilterRule(89085, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If
        ' When no condition matched, this is the caller's rc unchanged, so an earlier exclusion is
        ' preserved.
        Return rc

    End Function
#End Region

#Region "CSAssemblyFiltering_Case217 Accepts AWindow As a parameter"

    ''' <summary>
    ''' Picks one rule set by series: iSeriesID 21 to 24 goes to R89165 and any other series goes to
    ''' R89163.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case217(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Assemblies are kept unless a rule explicitly excludes them.
        Dim rc As Boolean = True

        ' The wrapper is built once here and passed to whichever helper runs, so both helpers read
        ' the same answers.
        Dim winProps As New WindowInfo_WNAE217(SourceWindow)

        ''''''''''''''''  All Versions  ''''''''''''''''''''''''''
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
            ' For example, iSeriesID 20 runs only this helper.
            rc = CSAssemblyFiltering_Case217_R89163(SourceWindow, AssemblyID, rc, winProps)
        End If

        ' This test is the exact complement of the one above, so exactly one helper runs for any
        ' series value. For example, iSeriesID 22 runs only R89165.
        If (winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
            rc = CSAssemblyFiltering_Case217_R89165(SourceWindow, AssemblyID, rc, winProps)
        End If


        ' The result is whatever the single selected helper returned.
        Return rc

    End Function
#End Region

#Region "CSAssemblyFiltering_Case217_R89163 Accepts WindowInfo_WNAE217 As a parameter"

    ''' <summary>
    ''' Applies two independent exclusion tests, and both may log for the same assembly. In the
    ''' first test, the jamb width must not be Other and must not be Unanswered, so an unanswered
    ''' jamb width with a non-PVC sill is kept by that test. In the second test, an Applied or Loose
    ''' 3 Sides extension excludes the assembly outright with a non-PVC sill, but with an All PVC
    ''' Sill only when the base jamb depth is 5 3/8" or 7 1/4".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case217_R89163(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE217) As Boolean


        ''''''''''''''''  All Versions  ''''''''''''''''''''''''''
        If (Not winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV2_Frame_JambWidthAnswer <> "Unanswered" AndAlso winProps.QV3_Frame_SillTypeAnswer <> "All PVC Sill") OrElse ((winProps.QV2_Frame_JambWidthAnswer = "5 3/8""") AndAlso (winProps.QV3_Frame_SillTypeAnswer = "All PVC Sill")) OrElse ((winProps.QV2_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)") AndAlso (winProps.QV3_Frame_SillTypeAnswer = "All PVC Sill")) Then

            'Exclude
            rc = False
            ' Logged when a standard jamb width is paired with a non-PVC sill, or when 5 3/8" or
            ' the 7 1/4" standard width is paired with an All PVC Sill.
            AddHistoryLogEntryFilterRule(69631, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If

        ''''''''''''''''  All Versions  ''''''''''''''''''''''''''
        If (winProps.QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso winProps.QV3_Frame_SillTypeAnswer <> "All PVC Sill") OrElse (winProps.QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso winProps.QV3_Frame_SillTypeAnswer <> "All PVC Sill") OrElse (winProps.QV5_Frame_BaseJambDepthAnswer = "5 3/8""" AndAlso winProps.QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso winProps.QV3_Frame_SillTypeAnswer = "All PVC Sill") OrElse (winProps.QV5_Frame_BaseJambDepthAnswer = "5 3/8""" AndAlso winProps.QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso winProps.QV3_Frame_SillTypeAnswer = "All PVC Sill") OrElse (winProps.QV5_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso winProps.QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso winProps.QV3_Frame_SillTypeAnswer = "All PVC Sill") OrElse (winProps.QV5_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso winProps.QV4_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso winProps.QV3_Frame_SillTypeAnswer = "All PVC Sill") Then
            'Exclude
            rc = False
            ' Reached even if the first block already excluded the assembly, which produces a
            ' second history entry.
            AddHistoryLogEntryFilterRule(69632, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If

        ' Returns False if either block matched; otherwise returns the rc passed in.
        Return rc

    End Function
#End Region

#Region "CSAssemblyFiltering_Case217_R89165 Accepts WindowInfo_WNAE217 As a parameter"

    ''' <summary>
    ''' For series 21 to 24, only the two fixed jamb widths exclude the assembly, and sill and
    ''' extension answers are ignored.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case217_R89165(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE217) As Boolean


        ''''''''''''''''  All Versions  ''''''''''''''''''''''''''
        If (winProps.QV2_Frame_JambWidthAnswer = "5 3/8""") OrElse (winProps.QV2_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)") Then
            'Exclude
            rc = False
            ' Logged for a 5 3/8" jamb width or the 7 1/4" standard width.
            AddHistoryLogEntryFilterRule(89164, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If

        ' Any other jamb width, including Other, leaves rc as passed in.
        Return rc

    End Function
#End Region

#Region "CSAssemblyFiltering_Case218 Accepts AWindow As a parameter"

    ''' <summary>
    ''' Excludes the assembly when the unit type is one of twelve partial-unit or component answers,
    ''' such as Glass Only, Screen Only, single jambs, Head, Sill, or extension pieces.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case218(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNAE218(SourceWindow)

        ' Matching is by whole-string equality, so a unit type that is absent from this list, such
        ' as Complete Unit, is kept.
        If ((winProps.QV2_UnitType_UnitTypeAnswer = "Glass Only") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Brickmould") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Interior Capping") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Exterior Capping") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Sill Extension") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Extensions")) Then

            'Exclude
            rc = False
            AddHistoryLogEntryFilterRule(70169, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If

        ' Returns True unless the unit type matched the list.
        Return rc

    End Function
#End Region

#Region "CSAssemblyFiltering_Case219 Accepts AWindow As a parameter"

    ''' <summary>
    ''' Keeps the assembly only for the two listed door glass families; any other answer, including
    ''' an empty one, excludes it.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case219(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNAE219(SourceWindow)

        ''''''''''''''''  All Versions  ''''''''''''''''''''''''''

        If (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship") AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line") Then
            'Exclude
            rc = False
            ' Reached whenever the family answer differs from both accepted values.
            AddHistoryLogEntryFilterRule(80701, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If


        ' Returns True only for Standard Quick Ship or Standard Complete Line.
        Return rc

    End Function
#End Region

#Region "CSAssemblyFiltering_Case220 Accepts AWindow As a parameter"

    ''' <summary>
    ''' Runs two independent exclusions, so a window that fails both logs two entries.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case220(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        Dim winProps As New WindowInfo_WNAE220(SourceWindow)


        ' Confirm that we are only processing SOLNEVO  windows

        If Not winProps.iPType = 83 Then
            ' Any window whose iPType is not 83 is excluded, whatever its part answers are.
            rc = False
            AddHistoryLogEntryFilterRule(74397, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Summary:  Do not process in a BOM any manufacturing item whose category contains "service".
        ''          In SOM windows, we process these items within the Additional Options block.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Summary:  In SOM, if we are processing a service item, there will be no part number and no integration.
        '' The part number will be SO.  We should not treat this like an item to be processed in a assembly/bill of material
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If (Not String.IsNullOrEmpty(winProps.QV2_Parts_PartCategoryStringValue) AndAlso winProps.QV2_Parts_PartCategoryStringValue.IndexOf("Service", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (Not String.IsNullOrEmpty(winProps.QV3_Parts_PartNumberStringValue) AndAlso winProps.QV3_Parts_PartNumberStringValue.IndexOf("Service", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            ' The IsNullOrEmpty guards stop IndexOf from being called on a missing value. The
            ' search is a case-insensitive substring match, so a category such as "Field SERVICE
            ' Kit" or a part number containing "service" is excluded.
            rc = False
            AddHistoryLogEntryFilterRule(90469, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
        End If

        ' Returns True only for an iPType 83 window whose part category and part number both lack
        ' "service".
        Return rc

    End Function
#End Region

#Region "CSAssemblyFiltering_Case203 Accepts AWindow As a parameter/ Reference: TFS#69350"

    ''' <summary>
    ''' Uses two exclusion tests whose unit-type lists do not overlap, so at most one of them logs.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case203(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        ' The wrapper exposes the answers for unit type, additional options, and the center-left
        ' panel exterior row that are used below.
        Dim winProps As New WindowInfo_WNAE203(SourceWindow)

        'Generally speaking, Products that are called to models within (sub-assemblies)
        'the overall [Library Name]\Products\Storefront folder
        'are not BOM parents and do not show a special section of information
        'on the standard BOM. In actual practice, any Storefront product
        'should have its dimensions recorded in the Additional Options dimensions
        'and passed for manufacturing using the APR integration. Accordingly, the
        'constraints applied to Sub-Assemblies of Storefront models will be in effect
        'whenever the sub-assembly entity is NOT a Panel Only model
        'Objects on the Panel Only model that pertain specifically to the Panel Only model
        'will not be restricted in this manner.

        'Panel Only
        If ((winProps.QV2_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (winProps.QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer = "No")) OrElse ((winProps.QV2_UnitType_UnitTypeAnswer = "Glass Only") AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (winProps.QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer = "No")) Then
            'Glass Only
            'Exclude
            rc = False
            ' Reached only for Panel Only or Glass Only units where the internal-only answer is
            ' Yes and the center-left panel exterior row is No; other Panel Only units are kept.
            AddHistoryLogEntryFilterRule(69350, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)
        End If

        If (winProps.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Brickmould") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Only") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Sill Extension") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Extensions") Then

            'Exclude
            rc = False
            ' Frame Only is excluded here, and Panel Only and Glass Only are not in this list.
            AddHistoryLogEntryFilterRule(70195, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If


        ' Returns True for any unit type not matched above, for example Complete Unit.
        Return rc

    End Function

#End Region

#Region "CSAssemblyFiltering_Case202 Accepts AWindow As a parameter Tfs#69352"

    ''' <summary>
    ''' Mirrors Case203 but tests the center panel exterior row, and it also sends Complete Unit
    ''' assemblies to an extra helper.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case202(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean


        ''''''''TELVOTRO Custom Code End BeforeAssemblyFilter_0 '''''''''''''''''

        Dim rc As Boolean = True

        ' The same wrapper instance is handed to R83728, which avoids rebuilding it from the
        ' window.
        Dim winProps As New WindowInfo_WNAE202(SourceWindow)


        ' Panel Only
        If ((winProps.QV2_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (winProps.QV5_RequiredPanels_CenterPanelExteriorRowAnswer = "No")) OrElse ((winProps.QV2_UnitType_UnitTypeAnswer = "Glass Only") AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (winProps.QV5_RequiredPanels_CenterPanelExteriorRowAnswer = "No")) Then
            'Panel Only
            'glass only
            'Exclude
            rc = False
            ' Reached only for Panel Only or Glass Only units with the internal-only answer Yes
            ' and the center panel exterior row No.
            AddHistoryLogEntryFilterRule(69352, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If

        If (winProps.QV2_UnitType_UnitTypeAnswer = "Brickmould") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Only") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Sill Extension") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Extensions") Then
            'Exclude
            rc = False
            ' This list has no overlap with the Panel Only/Glass Only test or with Complete Unit,
            ' so only one of the three branches can apply.
            AddHistoryLogEntryFilterRule(70197, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If

        ' Because Complete Unit matched neither earlier test, rc is still True when the helper is
        ' called.
        If (winProps.QV2_UnitType_UnitTypeAnswer = "Complete Unit") Then
            'Patch for defect#83728
            rc = CSAssemblyFiltering_Case202_R83728(SourceWindow, AssemblyID, rc, winProps)
        End If

        ' Returns the helper's result for Complete Unit; otherwise returns the outcome of the two
        ' tests above.
        Return rc


    End Function
#End Region


#Region "CSAssemblyFiltering_Case202_R83728 Accepts WindowInfo_WNAE202 As a parameter"

    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so this condition reads as two alternatives. Each
    ''' requires iPType 25, a loose handle Kit or Installed assembly answer, and an operating panel
    ''' that is neither Center Panel Operating Right nor Left.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case202_R83728(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE202) As Boolean


        ''''''''''''''''  All Versions  ''''''''''''''''''''''''''
        If (winProps.iPType = 25 AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit") AndAlso (winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") OrElse ((winProps.iPType = 25 AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed") AndAlso (winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left")) Then
            ' For example, iPType 25 with "FA Mobile panel Loose Handle Kit" and "Center Panel
            ' Operating Left" does not reach this line and is kept. The same answers with any
            ' other operating panel, or with an unanswered one, are excluded.
            rc = False
            AddHistoryLogEntryFilterRule(83723, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Assembly)

        End If
        ' Any iPType other than 25 always keeps the incoming rc.
        Return rc

    End Function
#End Region

#End Region


#End Region

End Class
