' Computes the string value of several bill-of-materials instructions for a window, with one
' private function per instruction case, each returning the value its matching rules produce.
' Every case function puts the window, its parent wrapping and its grille application into a
' BOMRule. It then builds a case-specific window-info object for answers and product type, and
' tests its rules in a fixed order. Each rule that matches overwrites the running result and logs
' a history entry with its rule number, so the last matching rule decides the value, and an empty
' string comes back when none match. Some rules take their value from DataAccess.LookupAttribute
' on a question answer while others set a fixed code. Several case functions hand product-type
' checks to small helpers that take the current result and return it, changed or not.
Imports WeltaRia.Analysis
Imports System.Drawing

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Returns MO or FX for instruction case 641. The first four rule blocks act only for assembly
  ''' 127 or 128 and depend on named custom conditions. The last three depend on the operating-panel
  ''' answer and the product type, and because they run later they override any earlier result. For
  ''' any other assembly only those last three can set a value.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case641(ByVal SourceWindow As AWindow, _
                                               ByVal AssemblyID As Integer, _
                                               ByVal InstructionID As Integer) As String
    ' Stays empty unless some rule below matches; each match replaces it, so the order of the rule
    ' blocks is their order of precedence.
    Dim rc As String = String.Empty
    Dim curWindow As AWindow = SourceWindow
    Dim parentWrap As MIREVELWrapping = Nothing
    Dim grilleApp As AGrilleApp = Nothing
    ' SourceWindow is dereferenced here without a check, so passing Nothing throws a
    ' NullReferenceException before any rule runs.
    parentWrap = curWindow.ParentWrapping
    grilleApp = curWindow.Grilleapp
    ' Carries the window context into the CSRuleVariableValue calls; later SetMainProperties calls
    ' change its rule settings on this same object instead of building a new one.
    Dim oRule As New BOMRule
    oRule.Window = curWindow
    oRule.Wrapping = parentWrap
    oRule.GrilleApp = grilleApp
    Dim sVal As String = String.Empty
    Dim bCond As Boolean
    ' Window-info object for this case; it supplies the question answers, the product type and the
    ' cached custom-condition results used below.
    Dim winProps As New WindowInfo_WNAIV641(curWindow)
    ' Input for CustomCondition, built once and wrapped in a new CustomBOMValueConditionParam at
    ' each evaluation.
    Dim bpl As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' Rule 69256 matches for assembly 127 when AcI834CXO or AcI834CXX holds; AcI834CXX is
    ' consulted only when the first is false, through the Not bCond branch below.
    bCond = AssemblyID = 127
    If bCond Then
      ' The CFNotSet flag makes each named condition evaluate at most once per winProps object,
      ' because it is cleared right after the result is stored; later blocks read the stored CF
      ' value instead of calling CustomCondition again.
      If winProps.CFNotSet_AcI834CXO Then
        winProps.CF_AcI834CXO = CustomCondition("AcI834CXO", New CustomBOMValueConditionParam(bpl))
        winProps.CFNotSet_AcI834CXO = False
      End If
      bCond = winProps.CF_AcI834CXO
    End If
    ' For assemblies other than 127, bCond is already False here and stays False, since the inner
    ' test repeats the assembly check.
    If Not bCond Then
      bCond = AssemblyID = 127
      If bCond Then
        If winProps.CFNotSet_AcI834CXX Then
          winProps.CF_AcI834CXX = CustomCondition("AcI834CXX", New CustomBOMValueConditionParam(bpl))
          winProps.CFNotSet_AcI834CXX = False
        End If
        bCond = winProps.CF_AcI834CXX
      End If
    End If
    ' Example: assembly 127 with AcI834CXO false and AcI834CXX true reaches here with bCond True,
    ' so rc becomes MO.
    If bCond Then

      'Rule 69256 AcI834CXX = MO
      ' MInD - AcI834CXX = MO
      sVal = "MO"
      rc = sVal
      ' Logs rule 69256 with the value just set; every rule in this file passes -1, -1,
      ' BomHistoryActions.Set and BomHistoryTargets.LineItemQuantity in the same way.
      AddHistoryLogEntryStandardValueRule(69256, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "MO")
    End If

    ' Rule 69258 mirrors 69256 for assembly 128, using AcI834COX in place of AcI834CXO; bCond is
    ' reassigned here, so the previous rule's outcome does not carry over.
    bCond = AssemblyID = 128
    If bCond Then
      If winProps.CFNotSet_AcI834COX Then
        winProps.CF_AcI834COX = CustomCondition("AcI834COX", New CustomBOMValueConditionParam(bpl))
        winProps.CFNotSet_AcI834COX = False
      End If
      bCond = winProps.CF_AcI834COX
    End If
    If Not bCond Then
      bCond = AssemblyID = 128
      If bCond Then
        If winProps.CFNotSet_AcI834CXX Then
          winProps.CF_AcI834CXX = CustomCondition("AcI834CXX", New CustomBOMValueConditionParam(bpl))
          winProps.CFNotSet_AcI834CXX = False
        End If
        bCond = winProps.CF_AcI834CXX
      End If
    End If
    If bCond Then

      'Rule 69258 AcI834CXX = MO
      ' MInD - AcI834CXX = MO
      sVal = "MO"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69258, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "MO")
    End If

    ' Rule 69259 is the complement of 69256 for assembly 127: it needs both AcI834CXO and
    ' AcI834CXX to be false, so for assembly 127 exactly one of MO or FX is set by these two
    ' rules.
    bCond = AssemblyID = 127
    If bCond Then
      If winProps.CFNotSet_AcI834CXO Then
        winProps.CF_AcI834CXO = CustomCondition("AcI834CXO", New CustomBOMValueConditionParam(bpl))
        winProps.CFNotSet_AcI834CXO = False
      End If
      bCond = Not winProps.CF_AcI834CXO
    End If
    ' Reached with bCond False for other assemblies or when AcI834CXO holds, which skips the
    ' AcI834CXX check and the FX assignment.
    If bCond Then
      If winProps.CFNotSet_AcI834CXX Then
        winProps.CF_AcI834CXX = CustomCondition("AcI834CXX", New CustomBOMValueConditionParam(bpl))
        winProps.CFNotSet_AcI834CXX = False
      End If
      bCond = Not winProps.CF_AcI834CXX
    End If
    If bCond Then

      'Rule 69259 AcI834CXX = FX
      ' MInD - AcI834CXX = FX
      sVal = "FX"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69259, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "FX")
    End If

    ' Rule 69260 is the complement of 69258 for assembly 128: FX only when AcI834COX and AcI834CXX
    ' are both false.
    bCond = AssemblyID = 128
    If bCond Then
      If winProps.CFNotSet_AcI834COX Then
        winProps.CF_AcI834COX = CustomCondition("AcI834COX", New CustomBOMValueConditionParam(bpl))
        winProps.CFNotSet_AcI834COX = False
      End If
      bCond = Not winProps.CF_AcI834COX
    End If
    If bCond Then
      If winProps.CFNotSet_AcI834CXX Then
        winProps.CF_AcI834CXX = CustomCondition("AcI834CXX", New CustomBOMValueConditionParam(bpl))
        winProps.CFNotSet_AcI834CXX = False
      End If
      bCond = Not winProps.CF_AcI834CXX
    End If
    If bCond Then

      'Rule 69260 AcI834CXX = FX
      ' MInD - AcI834CXX = FX
      sVal = "FX"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69260, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "FX")
    End If

    ' The first argument matches the rule number logged below; the BOMRule is updated in place
    ' before its answers are read.
    oRule.SetMainProperties(72391, 127, 641, 0, 0, 0)
    ' Each comparison builds a fresh RuleVariable and calls CSRuleVariableValue again; OrElse
    ' stops at the first match, so the second call happens only when the answer is not Center
    ' Panel Operating Left.
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" _
    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then

      'Rule 72391 MInD - AttributeFor237 = FX
      ' MInD - AttributeFor237 = FX
      sVal = "FX"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(72391, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "FX")
    End If

    ' Rule 72667 runs after 72391 and tests different answer strings, so at most one of the two
    ' matches as long as the answer reads the same on each call, and either one overrides the
    ' assembly-specific result set above.
    oRule.SetMainProperties(72667, 127, 641, 0, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" _
    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" _
    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" Then

      'Rule 72667 MInD - AttributeFor237 = MO
      ' MInD - AttributeFor237 = MO
      sVal = "MO"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(72667, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "MO")
    End If

    ' Product-type rule 72430 is tested last, so for these two product types FX wins over every
    ' earlier rule, including an MO from 72667.
    If winProps.iPType = ProductTypes.UnitVent_Wall_Bottom OrElse winProps.iPType = ProductTypes.SlideDoor_421_IG Then

      sVal = "FX"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(72430, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "FX")
    End If

    ' Example: assembly 127 with AcI834CXO true, answer Left & Right Operating Panels and a
    ' product type not listed above: 69256 sets MO, 72667 sets MO again, and MO is returned.
    Return rc
  End Function

  ''' <summary>
  ''' Returns the exterior color code for case 906: a table lookup when the paint answer is Yes,
  ''' otherwise the fixed code W141.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case906(ByVal SourceWindow As AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                ByVal InstructionID As Integer) As String
    Dim rc As String = String.Empty
    Dim curWindow As AWindow = SourceWindow
    Dim parentWrap As MIREVELWrapping = Nothing
    Dim grilleApp As AGrilleApp = Nothing
    parentWrap = curWindow.ParentWrapping
    grilleApp = curWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = curWindow
    oRule.Wrapping = parentWrap
    oRule.GrilleApp = grilleApp
    Dim sVal As String = String.Empty
    Dim lVal As String = ""
    Dim winProps As New WindowInfo_WNAIV906(curWindow)

    oRule.SetMainProperties(70921, 0, 906, 0, 0, 0)
    'Lookup Rule 70921 Slider Aluminum Exterior Color Code ٠387 based on Exterior Aluminum Base Color(c451)
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer, _
    RuleSections.Root, "Color / Finish", "Paint Bellevue Mobile Sash Exterior")) = "Yes" Then

      'Rule 70921 Slider Aluminum Exterior Color Code ٠387 based on Exterior Aluminum Base Color(c451)
      oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
      ' This read uses RuleSections.QuestionTable rather than Root, and the answer text becomes
      ' the key for the lookup below.
      sVal = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, _
      RuleSections.QuestionTable, "Base Color", "Exterior Aluminum Base Color"))
      ' Looks up the answer text with table key 451, the same as the second SetLookupProperties
      ' argument; the looked-up value, not the answer itself, becomes the result.
      lVal = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "451")
      rc = lVal
      AddHistoryLogEntryLookupTableRule(70921, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "Slider Aluminum Exterior Color Code")
    End If

    oRule.SetMainProperties(70922, 0, 906, 0, 0, 0)
    ' The exact negation of the rule 70921 test, so W141 is set only when the paint answer is not
    ' Yes, including when it is empty.
    If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer, _
    RuleSections.Root, "Color / Finish", "Paint Bellevue Mobile Sash Exterior")) = "Yes") Then

      'Rule 70922 W141
      'MInD - W141
      sVal = "W141"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(70922, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "W141")
    End If

    ' Example: paint answer Yes returns the lookup result for the base color answer; any other
    ' answer returns W141.
    Return rc
  End Function

  ''' <summary>
  ''' Returns the jamb arrangement for case 834. A lookup on the operating-panel answer sets the
  ''' starting value, the two screen-dependent rule groups may replace it with XO or OX for some
  ''' slide-door types, and product type SlideDoor_421_IG finally forces XO.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case834(ByVal SourceWindow As AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                ByVal InstructionID As Integer) As String
    Dim rc As String = String.Empty
    Dim curWindow As AWindow = SourceWindow
    Dim parentWrap As MIREVELWrapping = Nothing
    Dim grilleApp As AGrilleApp = Nothing
    parentWrap = curWindow.ParentWrapping
    grilleApp = curWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = curWindow
    oRule.Wrapping = parentWrap
    oRule.GrilleApp = grilleApp
    Dim sVal As String = String.Empty
    Dim lVal As String = ""
    Dim winProps As New WindowInfo_WNAIV834(curWindow)

    ' Rule 69194 runs unconditionally, so rc starts as the lookup of the operating-panel answer
    ' under key 504 before any override.
    oRule.SetMainProperties(69194, 0, 834, 0, 0, 0)
    'Lookup Rule 69194 Slider Jamb Arrangement ٠416 based on Operating Panel (Exterior View)(q120)
    If True Then

      'Rule 69194 Slider Jamb Arrangement ٠416 based on Operating Panel (Exterior View)(q120)
      oRule.SetLookupProperties(416, 504, "Slider Jamb Arrangement")
      sVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
      RuleSections.QuestionTable, "Unit Type", "Operating Panel (Exterior View)"))
      lVal = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "504")
      rc = lVal
      AddHistoryLogEntryLookupTableRule(69194, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "Slider Jamb Arrangement")
    End If

    ' Group 69197 holds for Left & Right Operating Panels when the screen side is Left or the
    ' option is No Screen or None, and for the 2LITE form under those same answers or with Two
    ' Screens. In VB AndAlso binds tighter than OrElse, so the unparenthesized pairs group just
    ' like the parenthesized ones.
    oRule.SetMainProperties(69197, 0, 0, 0, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" AndAlso _
    CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.Root, "Screen", "Screen Side")) = "Left" _
    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
      RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenOptionAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV5_Screen_ScreenOptionAnswer, _
      RuleSections.Root, "Screen", "Screen Option")) = "No Screen") _
    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
      RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenOptionAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV5_Screen_ScreenOptionAnswer, _
      RuleSections.Root, "Screen", "Screen Option")) = "None") _
    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" AndAlso _
    CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.Root, "Screen", "Screen Option")) = "Two Screens" _
    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
      RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV4_Screen_ScreenSideAnswer, _
      RuleSections.Root, "Screen", "Screen Side")) = "Left") _
    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
      RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenOptionAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV5_Screen_ScreenOptionAnswer, _
      RuleSections.Root, "Screen", "Screen Option")) = "No Screen") _
    OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
      RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenOptionAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV5_Screen_ScreenOptionAnswer, _
      RuleSections.Root, "Screen", "Screen Option")) = "None") _
    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" AndAlso _
    CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.Root, "Screen", "Screen Option")) = "Two Screens" Then

      ' The helper returns rc unchanged unless the product type is SlideDoor_420 or
      ' SlideDoor_422_IG, in which case it returns XO.
      rc = GetWindowInstructionValue_Case834_R69197(AssemblyID, InstructionID, rc, oRule, winProps)
    End If

    oRule.SetMainProperties(69200, 0, 0, 0, 0, 0)
    ' Group 69200 holds for either operating-panel form with the screen on the Right. A Right-side
    ' unit whose option is No Screen or None, or a 2LITE unit with Two Screens, satisfies both
    ' groups, and the later OX then replaces XO for the affected product types.
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" AndAlso _
    CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.Root, "Screen", "Screen Side")) = "Right" _
    OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
    RuleSections.Root, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)" AndAlso _
    CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.UserAnswer, winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.Root, "Screen", "Screen Side")) = "Right" Then

      rc = GetWindowInstructionValue_Case834_R69200(AssemblyID, InstructionID, rc, oRule, winProps)
    End If

    ' Checked after both groups, so for SlideDoor_421_IG the result is XO whatever the lookup or
    ' screen rules produced.
    If winProps.iPType = ProductTypes.SlideDoor_421_IG Then

      'Rule 69199 MInD - AttributeFor420 = XO
      ' MInD - AttributeFor420 = $PRODUCTFLOORINST
      sVal = "XO"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69199, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "XO")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Applies the XO values of rule group 69197 by product type; rc arrives ByVal holding the
  ''' caller's current value and goes back untouched when neither type matches.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case834_R69197(ByVal AssemblyID As Integer, _
                                                 ByVal InstructionID As Integer, ByVal rc As String, _
                                                 ByVal oRule As BOMRule, _
                                                 ByVal winProps As WindowInfo_WNAIV834) As String
    Dim sVal As String = String.Empty

    If winProps.iPType = ProductTypes.SlideDoor_420 Then

      'Rule 69195 MBD - AttributeFor420 = XO
      ' MBD - AttributeFor420 = $PRODUCTFLOORINST
      sVal = "XO"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69195, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "XO")
    End If

    ' Both product types give XO but log different rule numbers, 69195 or 69198, so the history
    ' shows which type set it.
    If winProps.iPType = ProductTypes.SlideDoor_422_IG Then

      'Rule 69198 MInD - AttributeFor422 = XO
      ' MInD - AttributeFor422 = $PRODUCTFLOORINST
      sVal = "XO"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69198, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "XO")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Counterpart of the 69197 helper for Right-side screens, returning OX for SlideDoor_420 under
  ''' rule 69196 or for SlideDoor_422_IG under rule 69201, and the incoming rc otherwise.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case834_R69200(ByVal AssemblyID As Integer, _
                                                 ByVal InstructionID As Integer, ByVal rc As String, _
                                                 ByVal oRule As BOMRule, _
                                                 ByVal winProps As WindowInfo_WNAIV834) As String
    Dim sVal As String = String.Empty

    If winProps.iPType = ProductTypes.SlideDoor_420 Then

      'Rule 69196 MBD - AttributeFor420 = OX
      ' MBD - AttributeFor420 = $PRODUCTFLOORINST
      sVal = "OX"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69196, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "OX")
    End If

    If winProps.iPType = ProductTypes.SlideDoor_422_IG Then

      'Rule 69201 MInD - AttributeFor422 = OX
      ' MInD - AttributeFor422 = $PRODUCTFLOORINST
      sVal = "OX"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(69201, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "OX")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Returns the slider operation for case 880: the lookup of the operating-panel answer under key
  ''' 511, replaced by OXXO when the base product type is SlideDoor_421_IG.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case880(ByVal SourceWindow As AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                ByVal InstructionID As Integer) As String
    Dim rc As String = String.Empty
    Dim curWindow As AWindow = SourceWindow
    Dim parentWrap As MIREVELWrapping = Nothing
    Dim grilleApp As AGrilleApp = Nothing
    parentWrap = curWindow.ParentWrapping
    grilleApp = curWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = curWindow
    oRule.Wrapping = parentWrap
    oRule.GrilleApp = grilleApp
    Dim sVal As String = String.Empty
    Dim lVal As String = ""
    Dim winProps As New WindowInfo_WNAIV880(curWindow)

    oRule.SetMainProperties(70386, 0, 880, 0, 0, 0)
    'Lookup Rule 70386 Slider Operation Full ٠420 based on Operating Panel (Exterior View)(q120)
    If True Then

      'Rule 70386 Slider Operation Full ٠420 based on Operating Panel (Exterior View)(q120)
      oRule.SetLookupProperties(420, 511, "Slider Operation Full")
      sVal = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", _
      RuleVariableTypes.UserAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, _
      RuleSections.QuestionTable, "Unit Type", "Operating Panel (Exterior View)"))
      ' rc is replaced by the lookup result here unconditionally, so the result is whatever
      ' LookupAttribute returns unless the override below applies.
      lVal = DataAccess.LookupAttribute(sVal, String.Empty, String.Empty, "511")
      rc = lVal
      AddHistoryLogEntryLookupTableRule(70386, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "Slider Operation Full")
    End If

    ' This rule tests iBasePType, not iPType as the other cases do, and runs after the lookup, so
    ' OXXO wins for that base type.
    If winProps.iBasePType = ProductTypes.SlideDoor_421_IG Then

      'Rule 70387 TBD - AttributeFor420 = OXXO
      ' TBD - AttributeFor420 = $PRODUCTFLOORINST
      sVal = "OXXO"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(70387, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "OXXO")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Returns 1 for case 765 when the product type is SlideDoor_420, SlideDoor_422_IG or
  ''' SlideDoor_421_IG, each through its own helper that logs a different rule, and an empty string
  ''' for any other product type.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case765(ByVal SourceWindow As AWindow, _
                                                ByVal AssemblyID As Integer, _
                                                ByVal InstructionID As Integer) As String
    Dim rc As String = String.Empty
    Dim curWindow As AWindow = SourceWindow
    Dim parentWrap As MIREVELWrapping = Nothing
    Dim grilleApp As AGrilleApp = Nothing
    parentWrap = curWindow.ParentWrapping
    grilleApp = curWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = curWindow
    oRule.Wrapping = parentWrap
    oRule.GrilleApp = grilleApp
    Dim winProps As New WindowInfo_WNAIV765(curWindow)

    ' The three checks are independent If blocks rather than ElseIf; each helper receives the
    ' current rc and returns 1, so the result does not depend on which one ran last.
    If winProps.iPType = ProductTypes.SlideDoor_420 Then

      rc = GetWindowInstructionValue_Case765_R72111(AssemblyID, InstructionID, rc, oRule, winProps)
    End If

    If winProps.iPType = ProductTypes.SlideDoor_422_IG Then

      rc = GetWindowInstructionValue_Case765_R72112(AssemblyID, InstructionID, rc, oRule, winProps)
    End If

    If winProps.iPType = ProductTypes.SlideDoor_421_IG Then

      rc = GetWindowInstructionValue_Case765_R72114(AssemblyID, InstructionID, rc, oRule, winProps)
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Sets 1 and logs rule 72109; the helper's name carries 72111, so search by the logged number
  ''' when tracing history entries.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case765_R72111(ByVal AssemblyID As Integer, _
                                                 ByVal InstructionID As Integer, ByVal rc As String, _
                                                 ByVal oRule As BOMRule, _
                                                 ByVal winProps As WindowInfo_WNAIV765) As String
    Dim sVal As String = String.Empty

    ' The condition is the constant True, so reaching this helper is enough to set the value.
    If True Then

      'Rule 72109 MCH Grille Style - AttributeFor9 = 1
      ' MCH Grille Style - AttributeFor9 = 1
      sVal = "1"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(72109, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "1")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Sets 1 and logs rule 72110, while its name carries 72112; reached only for SlideDoor_422_IG.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case765_R72112(ByVal AssemblyID As Integer, _
                                                 ByVal InstructionID As Integer, ByVal rc As String, _
                                                 ByVal oRule As BOMRule, _
                                                 ByVal winProps As WindowInfo_WNAIV765) As String
    Dim sVal As String = String.Empty

    If True Then

      'Rule 72110 MDJ Grille Style - AttributeFor8 = 1
      ' MDJ Grille Style - AttributeFor8 = 1
      sVal = "1"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(72110, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "1")
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Sets 1 and logs rule 72113, while its name carries 72114; reached only for SlideDoor_421_IG.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case765_R72114(ByVal AssemblyID As Integer, _
                                                 ByVal InstructionID As Integer, ByVal rc As String, _
                                                 ByVal oRule As BOMRule, _
                                                 ByVal winProps As WindowInfo_WNAIV765) As String
    Dim sVal As String = String.Empty

    If True Then

      'Rule 72113 MIZ Grille Style - AttributeFor10 = 1
      ' MIZ Grille Style - AttributeFor10 = 1
      sVal = "1"
      rc = sVal
      AddHistoryLogEntryStandardValueRule(72113, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.LineItemQuantity, "1")
    End If

    Return rc
  End Function

End Class
