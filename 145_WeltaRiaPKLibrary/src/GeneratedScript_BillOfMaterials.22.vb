#Region "Imports"

Imports System.Configuration.ConfigurationManager
Imports System.Data.DataSet
Imports System.Data.OleDb.OleDbConnection
Imports System.Globalization.CultureInfo
Imports System.IO
Imports WeltaRia
Imports ZALDETIA.Services
Imports ZALDETIA.Services.CutListService
Imports ZALDETIA.Services.CutListService.DataContracts
Imports ZALDETIA.Services.CutListService.DataContracts.Queries
Imports ZALDETIA.TdlCustomFunctions
Imports ZALDETIA.TdlCustomFunctions.Platform
Imports celltype = WeltaRia.CellTypes
Imports D = WeltaRia.BillOfMaterialsEntryDefinition
Imports EN = ZALDETIA.TdlCustomFunctions.ERPIntegrator.EnterpriseConstants
Imports IO = System.IO.File
Imports OD = WeltaRia.OptionDefinition
Imports pt = WeltaRia.ProductTypes
Imports PD = WeltaRia.ParameterDefinition
Imports TC = ZALDETIA.TdlCustomFunctions.TdlConstants
Imports TP = ZALDETIA.TdlCustomFunctions.TdlCustomFunctions
Imports UT = WeltaRia.UnitTypes
Imports WP = WeltaRia.WindowProduct
Imports VB = Microsoft.VisualBasic

#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials



#Region "#region - Assembly Filtering Logic"


#Region "#region - NAE Assembly Filtering Logic"

    ' Created On: 7/12/2019  

#Region "#region - W_NAE_AssemblyFiltering_Case_201 Assembly Filtering Logic"
'For Source Window – CSA_NA_Windows_201
Private Function CSAssemblyFiltering_Case201(
ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

' Determine whether "Keep or Discard" the input Assembly
Dim KeepOrDiscardResult As Boolean = True

'Check if the Units qualify
Dim SourceWindowInfo = New WindowInfo_WNAE201(SourceWindow)

' _discard is an integer constant. Assigning it to the Boolean result converts 0 to
' False, so every "KeepOrDiscardResult = _discard" below means the assembly is
' dropped.
Const _discard = 0

'Place "Filter Logic" here (You can use the following reference object properties and fields to perform filtering logic. Prefix all calls
'to these methods or properties by the reference object name, i.e. ReferenceObject.[MethodName] or ReferenceObject.[PropertyName])


'For Wineow Size based assembly filter
Dim Window As AWindow

Window = SourceWindow

' Case 69360: Added filtering so that the W_NAE_Pan Right E and ProjectList – WHS – Glazing Bead Stop - Vinyl does not show up when for Unit Types Panel Only, Glass Only, when Show Additional Options (Internal only) is Yes, and the Required Panels - Right Panel Exterior Row answer is not Yes.
If (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Panel Only" AndAlso SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso SourceWindowInfo.QV5_RequiredPanels_RightPanelExteriorRowAnswer <> "Yes" _
OrElse SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Glass Only" AndAlso SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso SourceWindowInfo.QV5_RequiredPanels_RightPanelExteriorRowAnswer <> "Yes") Then
' The condition above groups as (Panel Only AndAlso Yes AndAlso not Yes) OrElse
' (Glass Only AndAlso Yes AndAlso not Yes), because AndAlso binds tighter than
' OrElse. Any right exterior panel answer other than "Yes", including an empty
' one, discards here. The panel rules in cases 205, 206, 196 and 195 discard only
' on an exact "No".
KeepOrDiscardResult = _discard

' The entry is written after the result is set, so the log always receives False
' for a filtered assembly. The three -1 arguments are the same in every rule in
' this file.
AddHistoryLogEntryFilterRule(69360, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

'Case 70203 Added filtering so that the W_NAE_Screen E and ProjectList - WHS - Glazing Bead Stop - Vinyl not show up for Unit Types Brickmould, Screen Only, Right Jamb, Left Jamb, Jambs, Sill, Frame Only, Head, Sill Extension, Frame Extensions
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Brickmould") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse
(SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill Extension") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Extensions")) Then
' Rules are checked independently and none resets the result to True. Once any
' rule discards the assembly, later rules cannot keep it. When several rules
' match, each one writes its own history entry. Unit type answers are compared
' with the exact literal text, so an answer outside this list, such as "Complete
' Unit", leaves the result unchanged.
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(70203, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If


'Case 83727 For a Complete Unit, the FA Mobile panel loose handle kit and installed assemblies are discarded for the listed product types and operating panels
If (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Complete Unit") Then
' The helper takes the current result and returns it unchanged unless one of its
' rules matches. Neither earlier rule fires for "Complete Unit", so the value
' passed in here is always True.
KeepOrDiscardResult = CSAssemblyFiltering_Case201_R83727(SourceWindow, AssemblyID, KeepOrDiscardResult, SourceWindowInfo)
End If


' True keeps the assembly and False discards it. If no rule matches, the initial True
' is returned.
Return KeepOrDiscardResult
End Function

Private Function CSAssemblyFiltering_Case201_R83727(
ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE201) As Boolean

' Every branch needs both a product type and one of the two loose handle assembly
' answers. Over-under also needs a center panel operating left or right. Hinged needs
' the right operating panel exterior view. Horizontal sliding discards regardless of
' the operating panel.
If (winProps.iPType = ProductTypes.FAStackingOverUnder AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" AndAlso winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse (
winProps.iPType = ProductTypes.FAStackingOverUnder AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" AndAlso winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse (
winProps.iPType = ProductTypes.FAStackingOverUnder AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" AndAlso winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse (
winProps.iPType = ProductTypes.FAStackingOverUnder AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" AndAlso winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse (
winProps.iPType = ProductTypes.FAStackingHorizontalSliding AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit") OrElse (
winProps.iPType = ProductTypes.FAStackingHorizontalSliding AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed") OrElse (
winProps.iPType = ProductTypes.FAStackingHorizontalHinged AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" AndAlso winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (
winProps.iPType = ProductTypes.FAStackingHorizontalHinged AndAlso winProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" AndAlso winProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") Then
' This only ever sets False. When no branch matches, the caller's value is
' returned as it came in.
rc = False

' The history entry records the rule number passed here, together with the already
' discarded result.
AddHistoryLogEntryFilterRule(83718, rc, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

Return rc
End Function

#End Region

#Region "#region - W_NAE_AssemblyFiltering_Case_205 Assembly Filtering Logic"
'For Source Window – CSA_NA_Windows_205
Private Function CSAssemblyFiltering_Case205(
ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

' Determine whether "Keep or Discard" the input Assembly
Dim KeepOrDiscardResult As Boolean = True

'Check if the Units qualify
Dim SourceWindowInfo = New WindowInfo_WNAE205(SourceWindow)

Const _discard = 0

'Place "Filter Logic" here (You can use the following reference object properties and fields to perform filtering logic. Prefix all calls
'to these methods or properties by the reference object name, i.e. ReferenceObject.[MethodName] or ReferenceObject.[PropertyName])


'For Wineow Size based assembly filter
Dim Window As AWindow

Window = SourceWindow

'Case 68738 Discarded when the series is neither 1 nor 18
If Not SourceWindowInfo.iSeriesID = 1 AndAlso SourceWindowInfo.iSeriesID <> 18 Then
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(68738, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

' Case 69351: Added filtering so that the W_NAE_Pan Center L and ProjectList - WHS - Glazing Bead Stop - Vinyl does not show up for Unit Types Panel Only, Glass Only, when Show Additional Options (Internal only) is Yes, and the Required Panels - Center Left Interior is No.
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterLeftPanelInteriorRowAnswer = "No") _
  OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Glass Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterLeftPanelInteriorRowAnswer = "No")) Then
' The extra parentheses wrap single comparisons only, so AndAlso still binds
' first. The condition reads as (Panel Only AndAlso Yes AndAlso No) OrElse (Glass
' Only AndAlso Yes AndAlso No). An empty center left interior answer does not
' match "No" and keeps the assembly.
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(69351, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

'Case 70196 Added filtering so that the W_NAE_Screen C L and ProjectList - WHS - Glazing Bead Stop - Vinyl does not show up for Unit Types Brickmould , Jambs, Sill, Frame Only, Head, Sill Extension, Left Jamb, Right Jamb, Screen Only, Frame Extensions	
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Brickmould") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Only") OrElse
(SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill Extension") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Extensions")) Then
' Every unit type listed here is discarded whatever the series or panel answers
' are. "Panel Only" and "Glass Only" are not listed and rely on the rule above.
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(70196, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If
' True keeps the assembly. False means at least one rule above discarded it and logged
' an entry.
Return KeepOrDiscardResult
End Function

#End Region

#Region "#region - W_NAE_AssemblyFiltering_Case_206 Assembly Filtering Logic"
'For Source Window – CSA_NA_Windows_206
Private Function CSAssemblyFiltering_Case206(
ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

' Determine whether "Keep or Discard" the input Assembly
Dim KeepOrDiscardResult As Boolean = True

'Check if the Units qualify
Dim SourceWindowInfo = New WindowInfo_WNAE206(SourceWindow)

Const _discard = 0

'Place "Filter Logic" here (You can use the following reference object properties and fields to perform filtering logic. Prefix all calls
'to these methods or properties by the reference object name, i.e. ReferenceObject.[MethodName] or ReferenceObject.[PropertyName])


'For Wineow Size based assembly filter
Dim Window As AWindow

Window = SourceWindow

'Case 68739 Discarded when the series is neither 18 nor 1
If Not SourceWindowInfo.iSeriesID = 18 AndAlso SourceWindowInfo.iSeriesID <> 1 Then
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(68739, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

' Case 69355: Added filtering so that the W_NAE_Pan C and ProjectList - WHS - Glazing Bead Stop - Vinyl does not show up for Unit Types Panel Only, Glass Only, when Show Additional Options (Internal only) is Yes, and the Required Panels - Center Panel Interior is No.
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterPanelInteriorRowAnswer = "No") _
  OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Glass Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterPanelInteriorRowAnswer = "No")) Then
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(69355, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

'Case 70198 Added filtering so that the W_NAE_Screen E and ProjectList - WHS - Glazing Bead Stop - Vinyl does not show up for Unit Types Brickmould, Screen Only, Right Jamb, Left Jamb, Jambs, Sill, Frame Only, Head, Sill Extension, Frame Extensions
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Brickmould") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse
(SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill Extension") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Extensions")) Then
' Every unit type listed here is discarded whatever the series or panel answers
' are. "Panel Only" and "Glass Only" are not listed and rely on the rule above.
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(70198, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If
' True keeps the assembly. False means at least one rule above discarded it and logged
' an entry.
Return KeepOrDiscardResult
End Function

#End Region

#Region "#region - W_NAE_AssemblyFiltering_Case_196 Assembly Filtering Logic"
'For Source Window – CSA_NA_Windows_196
Private Function CSAssemblyFiltering_Case196(
ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

' Determine whether "Keep or Discard" the input Assembly
Dim KeepOrDiscardResult As Boolean = True

'Check if the Units qualify
Dim SourceWindowInfo = New WindowInfo_WNAE196(SourceWindow)

Const _discard = 0

'Place "Filter Logic" here (You can use the following reference object properties and fields to perform filtering logic. Prefix all calls
'to these methods or properties by the reference object name, i.e. ReferenceObject.[MethodName] or ReferenceObject.[PropertyName])


'For Wineow Size based assembly filter
Dim Window As AWindow

Window = SourceWindow

' Case 69294: Added filtering so that the W_NAE_Pan C L E and ProjectList - WHS - Glazing Bead Stop - Vinyl does not show up for Unit Types Brickmould, Frame Extensions, Jambs, Sill, Frame Only, Head, Left Jamb, Right Jamb, Screen Only, Panel Only, Glass Only, when Show Additional Options (Internal only) is Yes, and the Required Panels - Center Left Panel - Exterior Row is No.
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Only") OrElse
(SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Extensions") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Brickmould")) Then
' Unit types outside this list, for example "Complete Unit", "Panel Only" and
' "Glass Only", pass this rule untouched and are decided by the next one.
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(69294, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

' "Panel Only" and "Glass Only" are not in the previous list, so they are handled
' here. They are discarded only when internal options are shown and the center left
' exterior panel answer is exactly "No". Grouping is (Panel Only AndAlso Yes AndAlso
' No) OrElse (Glass Only AndAlso Yes AndAlso No).
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer = "No") _
  OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Glass Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterLeftPanelExteriorRowAnswer = "No")) Then
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(69342, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If
' True keeps the assembly. False means at least one rule above discarded it and logged
' an entry.
Return KeepOrDiscardResult
End Function

#End Region

#Region "#region - W_NAE_AssemblyFiltering_Case_195 Assembly Filtering Logic"
'For Source Window – CSA_NA_Windows_195
Private Function CSAssemblyFiltering_Case195(
ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean

' Determine whether "Keep or Discard" the input Assembly
Dim KeepOrDiscardResult As Boolean = True

'Check if the Units qualify
Dim SourceWindowInfo = New WindowInfo_WNAE195(SourceWindow)

Const _discard = 0

'Place "Filter Logic" here (You can use the following reference object properties and fields to perform filtering logic. Prefix all calls
'to these methods or properties by the reference object name, i.e. ReferenceObject.[MethodName] or ReferenceObject.[PropertyName])


'For Wineow Size based assembly filter
Dim Window As AWindow

Window = SourceWindow

'Case 69295 Added filtering so that the W_NAE_Pan C E and ProjectList - WHS - Glazing Bead Stop - Vinyl does not show up for Unit Types Brickmould, Frame Extensions, Jambs, Sill, Frame Only, Head,  Left Jamb, Right Jamb, Screen Only, Panel Only, Glass Only, when Show Additional Options (Internal only) is Yes, and the Required Panels - Center Panel Exterior is No.	
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Screen Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse
(SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Jambs") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Only") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Frame Extensions") OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Brickmould")) Then
' Unit types outside this list, for example "Complete Unit", "Panel Only" and
' "Glass Only", pass this rule untouched and are decided by the next one.
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(69295, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

' "Panel Only" and "Glass Only" are not in the previous list, so they are handled
' here. They are discarded only when internal options are shown and the center
' exterior panel answer is exactly "No". Any other answer, including an empty one,
' keeps the assembly.
If ((SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterPanelExteriorRowAnswer = "No") _
  OrElse (SourceWindowInfo.QV2_UnitType_UnitTypeAnswer = "Glass Only") AndAlso (SourceWindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (SourceWindowInfo.QV5_RequiredPanels_CenterPanelExteriorRowAnswer = "No")) Then
KeepOrDiscardResult = _discard

AddHistoryLogEntryFilterRule(69343, KeepOrDiscardResult, AssemblyID, -1, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.Assembly)
End If

' True keeps the assembly. False means at least one rule above discarded it and logged
' an entry.
Return KeepOrDiscardResult
End Function

#End Region

#End Region

#End Region


End Class
