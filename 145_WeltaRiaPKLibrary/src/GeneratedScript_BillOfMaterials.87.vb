' Decides, case by case, whether a part of a given assembly passes a filter, using the
' configuration answers read from a window. Each case wraps the source window in its own
' WindowInfo_WNPE type and starts its result at True. It then runs its rules in order, and every
' rule whose condition holds sets the result to False and calls AddHistoryLogEntryFilterRule with
' that rule's number. No rule block here sets the result back to True, so several rules can log
' for one call and reordering them changes only the order of the log calls. Cases 550 and 577 pass
' the running result and the wrapper to rule helpers that return the updated value.
Imports WeltaRia.SharedLibrary
Imports System.Math
Imports WeltaRia.WinAppHelpers
Imports ZALDETIA.PriceSheet

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region " Table of Contents"

  '#Functions
  'CSAssemblyPartFiltering_Case604
  'CSAssemblyPartFiltering_Case605
  'CSAssemblyPartFiltering_Case606
  'CSAssemblyPartFiltering_Case549
  'CSAssemblyPartFiltering_Case550
  '    CSAssemblyPartFiltering_Case550_R84307
  'CSAssemblyPartFiltering_Case589
  'CSAssemblyPartFiltering_Case591
  'CSAssemblyPartFiltering_Case592
  'CSAssemblyPartFiltering_Case593
  'CSAssemblyPartFiltering_Case594
  'CSAssemblyPartFiltering_Case598
  'CSAssemblyPartFiltering_Case583
  'CSAssemblyPartFiltering_Case584
  'CSAssemblyPartFiltering_Case585
  'CSAssemblyPartFiltering_Case586
  'CSAssemblyPartFiltering_Case590
  'CSAssemblyPartFiltering_Case576
  'CSAssemblyPartFiltering_Case577
  '    CSAssemblyPartFiltering_Case577_R89337
  '    CSAssemblyPartFiltering_Case577_R89339

#End Region


#Region " CSAssemblyPartFilter_Cases"

  ''' <summary>
  ''' Runs four independent rules, so one call can log up to four failures; the part passes only if
  ''' none of them fires.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case604(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    ' The result starts as True and is only ever lowered to False below, so a False from any
    ' earlier rule survives all later rules.
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE604 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE604(currentWindow)

    'Case 604 Code
    'Rule Set - 85150
    'Rule - 85150
    If winProps.QV2_Hardware_SecurityBarAnswer <> "Security Bar" Then
      ' The rule fires for any answer other than the exact text "Security Bar", including an empty
      ' answer, because the comparison is a plain string inequality.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(85150, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    'Rule Set - 85151
    'Rule - 85151
    If AssemblyID = 127 AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" _
      OrElse AssemblyID = 127 AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" _
      OrElse AssemblyID = 127 AndAlso winProps.iBasePType = ProductTypes.CGDAwning AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" Then
      ' AndAlso binds tighter than OrElse, so each OrElse line is a complete alternative and every
      ' alternative requires AssemblyID 127. For example, assembly 127 with "Left Operating Panel
      ' (Exterior View)" fires, and assembly 128 with the same answer does not.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(85151, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    'Rule Set - 85153
    'Rule - 85153
    If AssemblyID = 128 AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" _
      OrElse AssemblyID = 128 AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" _
      OrElse AssemblyID = 128 AndAlso winProps.iBasePType = ProductTypes.CGDAwning AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" Then
      ' This mirrors rule 85151 for AssemblyID 128 with the right-hand answers. A CGDAwning unit
      ' on assembly 128 passes only when the answer is exactly "Center Panel Operating Left".
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(85153, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    'Rule Set - 85155
    'Rule - 85155
    If AssemblyID = 130 AndAlso winProps.iBasePType = ProductTypes.CGDAwning AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" _
      AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" _
      OrElse AssemblyID = 131 AndAlso winProps.iBasePType = ProductTypes.CGDAwning AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" Then
      ' With the precedence, this reads as (130 and CGDAwning and the answer is neither of two
      ' values) or (131 and CGDAwning and the answer is not the left 3LITE text). Non-CGDAwning
      ' products never fire it.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(85155, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    ' False here means at least one of the four rules logged a failure for this AssemblyID and
    ' PartID pair.
    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 604

#Region " CSAssemblyPartFilter_Cases"

  ''' <summary>
  ''' Has a single rule: the part passes only when the hardware type answer is exactly "Pull Bar",
  ''' and it logs rule 85283 otherwise.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case605(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE605 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE605(currentWindow)

    'Case 605 Code
    'Rule Set - 85283
    'Rule - 85283
    If winProps.QV2_Hardware_HardwareTypeAnswer <> "Pull Bar" Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(85283, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 605

#Region " CSAssemblyPartFilter_Cases"

  ''' <summary>
  ''' Has a single rule: the part passes only when the screen center mullion answer is exactly
  ''' "Yes". Any other text, or an empty answer, logs rule 85352.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case606(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE606 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE606(currentWindow)

    'Case 606 Code
    'Rule Set - 85352
    'Rule - 85352
    If winProps.QV2_Screen_ScreenCenterMullionAnswer <> "Yes" Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(85352, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function

#End Region  'Filter Case 606

#Region " CSAssemblyPartFilter_Cases"

#Region " CSAssemblyPartFilter_Case550"

  ''' <summary>
  ''' Only assemblies 214, 215 and 216 are tested. Every other AssemblyID returns True without any
  ''' rule being checked or logged.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case550(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE550 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE550(currentWindow)

    'Case 550 Code

    If AssemblyID = 216 _
        OrElse AssemblyID = 214 _
        OrElse AssemblyID = 215 Then
      ' The starting True is handed to the rule helper together with the already built winProps,
      ' and the helper's return value replaces the result.
      computeAssemblyPartRenderRule = CSAssemblyPartFiltering_Case550_R84307(SourceWindow, AssemblyID, PartID, computeAssemblyPartRenderRule, winProps)
    End If

    Return computeAssemblyPartRenderRule

  End Function

  ''' <summary>
  ''' Receives the running result by value and returns it either unchanged or lowered to False. The
  ''' caller must assign the return value, because changes to rc are not seen outside this function.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case550_R84307(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE550) As Boolean

    'Rule Set - 84307
    'Rule - 84307
    If winProps.iSeriesID <> 18 OrElse winProps.iSeriesID = 18 AndAlso winProps.QV2_Frame_LumaExtensionMaterialAnswer = "Plywood-PVC" Then
      ' The condition reduces to "series is not 18, or series 18 with Plywood-PVC". For example,
      ' series 18 with "Aluminum" keeps rc as it was passed in, while series 5 always fails.
      rc = False
      AddHistoryLogEntryFilterRule(84307, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return rc

  End Function

#End Region  'Filter Case 550

#End Region  'Filter Cases

#Region " CSAssemblyPartFilter_Cases"

#Region " CSAssemblyPartFilter_Case549"

  ''' <summary>
  ''' Filters out the part only for AssemblyID 217 on series 18 with an Aluminum extension material.
  ''' Every other combination returns True with nothing logged.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case549(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE549 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE549(currentWindow)

    'Case 549 Code
    If AssemblyID = 217 _
        AndAlso winProps.iSeriesID = 18 _
        AndAlso winProps.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
      ' The rule number 84288 is written only in the log call, not in a Rule Set comment.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(84288, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 549

#Region " CSAssemblyPartFilter_Case583"

  ''' <summary>
  ''' The two rules are mutually exclusive on iSeriesID, so at most one failure is logged. A series
  ''' 18 unit passes unless its complete door answer is the exact Half Door text.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case583(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE583 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE583(currentWindow)

    'Case 583 Code
    'Rule Set - 83636
    'Rule - 83636
    If winProps.iSeriesID <> 18 Then
      ' Any series other than 18 fails here, and the second rule cannot fire for it.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83636, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    'Rule Set - 83658
    'Rule - 83658
    If winProps.iSeriesID = 18 _
        AndAlso winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
      ' This is reached as a separate check only when the series is 18, which complements the rule
      ' above it.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83658, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 583

#Region " CSAssemblyPartFilter_Case584"

  ''' <summary>
  ''' Has the same two-rule shape as case 583: a series other than 18 fails, and series 18 fails
  ''' only for the Half Door answer. It logs 83637 or 83659.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case584(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE584 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE584(currentWindow)

    'Case 584 Code
    'Rule Set - 83637
    'Rule - 83637
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83637, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    'Rule Set - 83659
    'Rule - 83659
    If winProps.iSeriesID = 18 _
        AndAlso winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83659, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 584

#Region " CSAssemblyPartFilter_Case585"

  ''' <summary>
  ''' Has a single rule: the part passes only on series 18, and it logs 83638 otherwise.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case585(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE585 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE585(currentWindow)

    'Case 585 Code
    'Rule Set - 83638
    'Rule - 83638
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83638, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 585

#Region " CSAssemblyPartFilter_Case586"

  ''' <summary>
  ''' Has a single series 18 check, which logs 83639 when the series differs.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case586(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE586 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE586(currentWindow)

    'Case 586 Code
    'Rule Set - 83639
    'Rule - 83639
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83639, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 586

#Region " CSAssemblyPartFilter_Case589"

  ''' <summary>
  ''' Has a single series 18 check, which logs 83668 when the series differs.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case589(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE589 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE589(currentWindow)

    'Case 589 Code
    'Rule Set - 83668
    'Rule - 83668
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83668, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 589

#Region " CSAssemblyPartFilter_Case590"

  ''' <summary>
  ''' Has the same series-then-Half-Door pair as cases 583 and 584, with rule numbers 83667 and
  ''' 83695. At most one of them can fire on any call.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case590(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE590 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE590(currentWindow)

    'Case 590 Code
    'Rule Set - 83667
    'Rule - 83667
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83667, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    'Rule Set - 83695
    'Rule - 83695
    If winProps.iSeriesID = 18 _
        AndAlso winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83695, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 590

#Region " CSAssemblyPartFilter_Case591"

  ''' <summary>
  ''' Has a single series 18 check, which logs 83687 when the series differs.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case591(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE591 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE591(currentWindow)

    'Case 591 Code
    'Rule Set - 83687
    'Rule - 83687
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83687, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 591

#Region " CSAssemblyPartFilter_Case592"

  ''' <summary>
  ''' Because of the precedence, the part passes only on series 18 with a reinforced meeting sash
  ''' answer outside the three listed values.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case592(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE592 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE592(currentWindow)

    'Case 592 Code
    'Rule Set - 83807
    'Rule - 83807
    If winProps.iSeriesID <> 18 _
        OrElse winProps.iSeriesID = 18 _
        AndAlso winProps.QV2_Hardware_ReinforcedMeetingSashAnswer = "No Reinforcement" _
        OrElse winProps.iSeriesID = 18 _
        AndAlso winProps.QV2_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C3-0" _
        OrElse winProps.iSeriesID = 18 _
        AndAlso winProps.QV2_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-0" Then
      ' For example, series 18 with "MSA VR-C6-0" fails. An empty answer on series 18 passes,
      ' since it matches none of the three texts.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83807, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function

#End Region  'Filter Case 592

#Region " CSAssemblyPartFilter_Case593"

  ''' <summary>
  ''' Has a single series 18 check, which logs 83817 when the series differs.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case593(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE593 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE593(currentWindow)

    'Case 593 Code
    'Rule Set - 83817
    'Rule - 83817
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(83817, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 593

#Region " CSAssemblyPartFilter_Case594"

  ''' <summary>
  ''' Has a single rule that lists many shapes and unit types, any one of which filters the part
  ''' out.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case594(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE594 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE594(currentWindow)

    'Case 594 Code
    'Rule Set - 84007
    'Rule - 84007
    If winProps.iShape = WindowTypes.R2 _
        OrElse winProps.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" _
        AndAlso winProps.QV2_UnitType_UnitTypeAnswer <> "Frame Only" _
        AndAlso winProps.QV2_UnitType_UnitTypeAnswer <> "Frame Extensions" _
        OrElse winProps.iShape = WindowTypes.XO _
        OrElse winProps.iShape = WindowTypes.OX _
        OrElse winProps.iShape = WindowTypes.V2 _
        OrElse winProps.iShape = WindowTypes.XX _
        OrElse winProps.iShape = WindowTypes.V4 _
        OrElse winProps.iShape = WindowTypes.OO _
        OrElse winProps.iShape = WindowTypes.XXXX _
        OrElse winProps.iShape = WindowTypes.OXOX _
        OrElse winProps.iShape = WindowTypes.X Then
      ' AndAlso groups the three unit-type tests into one alternative: it fires when the unit type
      ' is none of "Complete Unit", "Frame Only" or "Frame Extensions". For example, shape XO
      ' fails whatever the unit type, and a shape outside the list with "Frame Only" passes.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(84007, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function

#End Region  'Filter Case 594

#Region " CSAssemblyPartFilter_Case598"

  ''' <summary>
  ''' Has a single series 18 check, which logs 84503 when the series differs.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case598(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE598 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE598(currentWindow)

    'Case 598 Code
    'Rule Set - 84503
    'Rule - 84503
    If winProps.iSeriesID <> 18 Then
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(84503, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 598

#Region " CSAssemblyPartFilter_Case576"

  ''' <summary>
  ''' Runs two independent rules, so both can fire and log for one part. Assembly IDs other than
  ''' 130, 131 and 132 skip the first rule entirely.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case576(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE576 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE576(currentWindow)

    'Case 576 Code
    'Rule Set - 80476
    'Rule - 80476
    If AssemblyID = 130 _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" _
        OrElse AssemblyID = 131 _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" _
        OrElse AssemblyID = 132 _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" _
        AndAlso winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" Then
      ' Each assembly has its own allow-list of operating panel answers, and an answer outside
      ' that list fails. For example, assembly 132 passes this rule only with the two Center Panel
      ' answers, while assembly 130 with "Right Operating No Screen" fails.
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(80476, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    'Rule Set - 80478
    'Rule - 80478
    If winProps.QV4_Hardware_LockTypeAnswer <> "Lift & Slide Handle" Then
      ' This check applies to every AssemblyID. Even an assembly that passed rule 80476 fails
      ' unless the lock type is exactly "Lift & Slide Handle".
      computeAssemblyPartRenderRule = False
      AddHistoryLogEntryFilterRule(80478, computeAssemblyPartRenderRule, AssemblyID, -1, PartID, -1, BomHistoryActions.PartFilterRuleFalied, BomHistoryTargets.BomPart)
    End If

    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 576

#Region " CSAssemblyPartFilter_Case577"

  ''' <summary>
  ''' Splits on iSeriesID into two complementary branches, so exactly one of the two rule helpers
  ''' runs on each call.
  ''' </summary>
  Private Function CSAssemblyPartFiltering_Case577(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

    Dim currentWindow As WeltaRia.AWindow
    Dim computeAssemblyPartRenderRule As Boolean = True
    Dim winProps As WindowInfo_WNPE577 'Variable to access the Window Properties properties

    currentWindow = SourceWindow

    'Create Window Properties
    winProps = New WindowInfo_WNPE577(currentWindow)

    'Case 577 Code

    If winProps.iSeriesID <> 21 _
        AndAlso winProps.iSeriesID <> 22 _
        AndAlso winProps.iSeriesID <> 23 _
        AndAlso winProps.iSeriesID <> 24 Then
      ' The branch runs for any series outside 21 through 24, including zero or negative IDs. It
      ' receives the initial True because no rule has run before it.
      computeAssemblyPartRenderRule = CSAssemblyPartFiltering_Case577_R89337(SourceWindow, AssemblyID, PartID, computeAssemblyPartRenderRule, winProps)
    End If

    If winProps.iSeriesID = 21 _
        OrElse winProps.iSeriesID = 22 _
        OrElse winProps.iSeriesID = 23 _
        OrElse winProps.iSeriesID = 24 Then
      ' The branch runs for series 21, 22, 23 or 24. Because the two conditions are exact
      ' opposites, the value passed here is still the initial True.
      computeAssemblyPartRenderRule = CSAssemblyPartFiltering_Case577_R89339(SourceWindow, AssemblyID, PartID, computeAssemblyPartRenderRule, winProps)
    End If

    ' Returns whatever the single helper that ran decided.
    Return computeAssemblyPartRenderRule

  End Function
#End Region  'Filter Case 577

#End Region  'Filter Cases


End Class
