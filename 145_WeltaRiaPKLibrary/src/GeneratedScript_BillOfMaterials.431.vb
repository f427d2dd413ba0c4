' Builds part-number strings for individual window BOM parts, with one private function per part
' case, inside the NonCS_BillOfMaterials partial class. Each case function wraps the source
' window, its parent wrapping and its grille in a BOMRule, builds a per-case window info object,
' and then either sets a value inline or passes an empty accumulator to a rule helper chosen by
' the window's series ID. Each helper starts the part number with a standard value, logged as Add.
' It then appends tokens from question answers, a lookup table or fixed text, each logged as
' Concatenate, so the history log records every intermediate string. oRule is shared along the
' way: SetMainProperties is called on it before each condition, so every condition is evaluated
' under its own rule ID.
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Part 409 - Window Part ID Value"
  ''' <summary>
  ''' Part-number value for case 408. Only series 1 has a rule, and any other series returns
  ''' String.Empty. oRule and winProps are built once here and handed to the helper, which changes
  ''' oRule through SetMainProperties and SetLookupProperties.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case408(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    ' ParentWrapping and Grilleapp are read without a check, so a Nothing SourceWindow throws a
    ' NullReferenceException here before any rule runs.
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    ' oRule carries the window, wrapping and grille into the helper. The helper only adds rule IDs
    ' and lookup settings to it.
    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    ' WindowInfo_WNPC408 is built from the frame and supplies both the series ID tested below and
    ' the base color answer the helper reads.
    Dim winProps = New WindowInfo_WNPC408(oFrame)

    If (winProps.iSeriesID = 1) Then
      ' strReturn is still String.Empty when passed as rc. The helper overwrites rc with its first
      ' standard value, so the incoming value has no effect.
      strReturn = GetWindowPartIDValue_Case408_R67661(AssemblyID, PartID, strReturn, oRule, winProps)
    End If
    Return strReturn
  End Function

  ''' <summary>
  ''' Builds TV__ + lookup result + PCAV. With a lookup result of X, rc goes from "TV__" to "TV__X"
  ''' to "TV__XPCAV". An empty lookup result gives "TV__PCAV". Each step logs the running rc under
  ''' its own rule ID: 67658, 67659, 67660.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case408_R67661(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC408) As String

    Dim strReturn As String = String.Empty
    ' Holds the exterior aluminum base color answer, which becomes the key for the table lookup.
    Dim strFormulaPart As String = ""

    ' The always-true block keeps the same shape as conditional rules, and its body always runs.
    If (True) Then
      'Standard value: TV__
      rc = "TV__"
      ' The first entry is logged as Add because it replaces whatever rc held. Every later step in
      ' this helper logs Concatenate.
      Me.AddHistoryLogEntryStandardValueRule(67658, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "TV__")

      ' Meaning: Load Lookup Table
      oRule.SetMainProperties(67659, 0, 0, 408, 0, 0)

      ' Meaning: Lookup Table
      oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")

      ' Meaning: Base Color/Exterior Aluminum Base Color
      strFormulaPart = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV02_BaseColor, "Base Color", "Exterior Aluminum Base Color"))

      ' Meaning: Lookup Table's Value
      strReturn = DataAccess.LookupAttribute(strFormulaPart, String.Empty, String.Empty, "487")
      ' The base color answer is looked up in table "487", the same table number given to
      ' SetLookupProperties above. strReturn is overwritten with the result, which is then
      ' appended to the TV__ prefix.
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryLookupTableRule(67659, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                           BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code Simplified")


      'Standard value: PCAV
      strReturn = "PCAV"
      ' PCAV is always appended after the lookup token, so it stays the final suffix whatever the
      ' lookup returns.
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(67660, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                           BomHistoryTargets.PartNumber, "PCAV")
    End If
    ' rc, not strReturn, holds the full part number; strReturn only holds the latest token.
    Return rc

  End Function

#End Region 'Part 409 - Window Part ID Value
#Region "Part 415 - Window Part ID Value"
  ''' <summary>
  ''' Case 414 picks one rule per series: series 1 gives the fixed TV__WVVFB, and series 18 builds a
  ''' value from the frame vintage answer. The two tests are separate Ifs, but one series ID can
  ''' satisfy only one of them, so at most one helper runs. Any other series returns String.Empty.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case414(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim winProps = New WindowInfo_WNPC414(oFrame)

    If (winProps.iSeriesID = 1) Then
      strReturn = GetWindowPartIDValue_Case414_R67663(AssemblyID, PartID, strReturn, oRule, winProps)
    End If
    If (winProps.iSeriesID = 18) Then
      strReturn = GetWindowPartIDValue_Case414_R68308(AssemblyID, PartID, strReturn, oRule, winProps)
    End If
    Return strReturn
  End Function

  ''' <summary>
  ''' Series 1 rule: the part number is a single fixed standard value logged as Add. oRule and
  ''' winProps are not read here.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case414_R67663(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC414) As String

    Dim strReturn As String = String.Empty
    If (True) Then
      'Standard value: TV__WVVFB
      rc = "TV__WVVFB"
      Me.AddHistoryLogEntryStandardValueRule(67662, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "TV__WVVFB")

    End If
    Return rc

  End Function

  ''' <summary>
  ''' Chooses the builder from the Luma Frame Vintage answer. Insulbar Frame and Unanswered both
  ''' lead to R83575 (L___BKTHB-I), and Pre August 2017 leads to R83577 (LV__WVTHB- plus a gasket
  ''' letter). Any other answer leaves rc as passed in, which is String.Empty from the dispatcher.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case414_R68308(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC414) As String

    ' If Question code QV2_Frame_LumaFrameVintageAnswer = Insulbar Frame or Unanswered Then
    oRule.SetMainProperties(83575, 0, 0, 0, 0, 0)
    ' oRule is given rule ID 83575 just above, before the answer is read. The ElseIf fetches the
    ' same answer again rather than reusing this result.
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.QV02_Frame, "Frame", "Luma Frame Vintage")) = "Insulbar Frame" Then
      rc = GetWindowPartIDValue_Case414_R83575(AssemblyID, PartID, rc, oRule, winProps)
    ElseIf CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.QV02_Frame, "Frame", "Luma Frame Vintage")) = "Unanswered" Then
      rc = GetWindowPartIDValue_Case414_R83575(AssemblyID, PartID, rc, oRule, winProps)
    End If

    ' If Question code QV2_Frame_LumaFrameVintageAnswer = Pre August 2017 Then
    oRule.SetMainProperties(83577, 0, 0, 0, 0, 0)
    ' oRule is switched to rule ID 83577 before this test. For a given answer value, this
    ' comparison and the two above cannot both match, because they test different strings.
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_LumaFrameVintageAnswer, RuleSections.QV02_Frame, "Frame", "Luma Frame Vintage")) = "Pre August 2017" Then
      rc = GetWindowPartIDValue_Case414_R83577(AssemblyID, PartID, rc, oRule, winProps)
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Produces L___BKTHB-I. rc is overwritten with L___, which discards anything passed in, and then
  ''' BKTHB-I is appended. Each step is logged with the running value.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case414_R83575(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC414) As String

    Dim strReturn As String = String.Empty

    If (True) Then
      ' Firstly, add Standard Value = L
      ' Meaning: Concatenate Standard Value
      strReturn = "L___"
      rc = strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83574, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "L___")

      ' Second, add bk-thb-i token
      ' Meaning: Concatenate Standard Value
      strReturn = "BKTHB-I"
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83581, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                           BomHistoryTargets.PartNumber, "BKTHB-I")

    End If

    ' Returns the fixed two-token value; winProps and oRule are not consulted.
    Return rc

  End Function

  ''' <summary>
  ''' Produces LV__WVTHB- followed by a gasket letter chosen from the assembly ID and the screen
  ''' answers. The prefix overwrites rc, so the incoming value is discarded.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case414_R83577(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC414) As String

    Dim strReturn As String = String.Empty

    If (True) Then

      ' First, add LV__ standardized value
      ' Meaning: Standard Value =  LV__
      strReturn = "LV__"
      rc = strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83576, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "LV__")

      ' Second, add WVTHB- standardized value
      ' Meaning: Standard Value =  WVTHB-
      strReturn = "WVTHB-"
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83578, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                           BomHistoryTargets.PartNumber, "WVTHB-")

    End If

    ' Logic below here makes the system add the proper gasket attributes (N and L)
    ' If (Assembly = 127, Screen Option Not = No Screen, Screen Side Not = Left) or (Assembly = 128, Screen Side Not = Right) Then
    oRule.SetMainProperties(83579, 0, 0, 414, 0, 0)
    ' The N test and the L test below are complements for assemblies 127 and 128, so each of these
    ' gets exactly one letter. Assembly 127 with any option other than No Screen and a side other
    ' than Left gives LV__WVTHB-N. Assembly 127 with No Screen or side Left gives LV__WVTHB-L.
    ' Assembly 128 gives L for side Right and N otherwise. Any other assembly ID gets no letter.
    If (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Screen_ScreenOptionAnswer, RuleSections.QV04_Screen, "Screen", "Screen Option")) <> "No Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.QV05_Screen, "Screen", "Screen Side")) <> "Left") OrElse
       (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.QV05_Screen, "Screen", "Screen Side")) <> "Right") Then
      ' Add N gasket
      strReturn = "N"
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83579, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                            BomHistoryTargets.PartNumber, "N")
    End If

    ' If (Assembly = 127, Screen Option = No Screen) or (Assembly = 127, Screen Side = Left) or (Assembly = 128, Screen Side = Right) Then
    oRule.SetMainProperties(83580, 0, 0, 414, 0, 0)
    ' AndAlso and OrElse short-circuit, so screen answers are read only when the assembly ID
    ' matches. For assembly 128, the screen option is never consulted, only the screen side.
    If (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Screen_ScreenOptionAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_Screen_ScreenOptionAnswer, RuleSections.QV04_Screen, "Screen", "Screen Option")) = "No Screen") OrElse
       (AssemblyID = 127 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.QV05_Screen, "Screen", "Screen Side")) = "Left") OrElse
       (AssemblyID = 128 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.QV05_Screen, "Screen", "Screen Side")) = "Right") Then
      ' Add L gasket
      strReturn = "L"
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83580, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                            BomHistoryTargets.PartNumber, "L")
    End If

    ' Returns the LV__WVTHB- prefix plus at most one gasket letter.
    Return rc
  End Function

#End Region 'Part 415 - Window Part ID Value

#Region "Part 428 - Window Part ID Value"
  ''' <summary>
  ''' Case 427: series 1 uses the fixed T---WFBST, and series 18 builds T---, then a color letter,
  ''' then FBSB. Other series return String.Empty.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case427(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim winProps = New WindowInfo_WNPC427(oFrame)

    If (winProps.iSeriesID = 1) Then
      strReturn = GetWindowPartIDValue_Case427_R67673(AssemblyID, PartID, strReturn, oRule, winProps)
    End If
    If (winProps.iSeriesID = 18) Then
      strReturn = GetWindowPartIDValue_Case427_R68246(AssemblyID, PartID, strReturn, oRule, winProps)
    End If
    Return strReturn
  End Function

  ''' <summary>
  ''' Fixed T---WFBST overwrites rc and is logged as Add; no answers are read.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case427_R67673(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC427) As String

    Dim strReturn As String = String.Empty
    If (True) Then
      'Standard value: T---WFBST
      rc = "T---WFBST"
      Me.AddHistoryLogEntryStandardValueRule(67672, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "T---WFBST")

    End If
    Return rc

  End Function

  ''' <summary>
  ''' Builds T--- + W or G + FBSB. An exterior aluminum base color answer of exactly "White
  ''' (K-1285)" gives T---WFBSB, and any other answer gives T---GFBSB. Exactly one letter is added
  ''' because the two tests use = and &lt;&gt; on the same answer.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case427_R68246(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC427) As String

    Dim strReturn As String = String.Empty

    If (True) Then
      'Standard value: T---
      rc = "T---"
      Me.AddHistoryLogEntryStandardValueRule(68245, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "T---")
    End If

    ' If Question code QV2_BaseColor_ExteriorAluminumBaseColorAnswer = White (K-1285) Then
    oRule.SetMainProperties(83662, 0, 0, 427, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV02_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
      ' Standard Value 'final token W'
      strReturn = "W"
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83662, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                            BomHistoryTargets.PartNumber, "W")
    End If

    ' If Question code QV2_BaseColor_ExteriorAluminumBaseColorAnswer Not = White (K-1285) Then
    oRule.SetMainProperties(83663, 0, 0, 427, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV02_BaseColor, "Base Color", "Exterior Aluminum Base Color")) <> "White (K-1285)" Then
      ' Standard Value 'final token G'
      strReturn = "G"
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83663, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                            BomHistoryTargets.PartNumber, "G")
    End If

    ' FBSB is appended after the color letter whichever branch ran, so it always closes the value.
    If (True) Then
      'Standard value: FBSB
      strReturn = "FBSB"
      rc = rc & strReturn
      'Add History Log entry
      Me.AddHistoryLogEntryStandardValueRule(83661, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate,
                           BomHistoryTargets.PartNumber, "FBSB")
    End If
    Return rc
  End Function

#End Region 'Part 428 - Window Part ID Value
#Region "Part 426 - Window Part ID Value"
  ''' <summary>
  ''' Case 425 has no helper: series 1 gets T---WHKPR-2 inline, and any other series gets
  ''' String.Empty. strFormulaPart only stages the constant.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case425(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim strFormulaPart As String = String.Empty

    Dim winProps = New WindowInfo_WNPC425(oFrame)
    If (winProps.iSeriesID = 1) Then

      'Standard value: T---WHKPR-2
      strFormulaPart = "T---WHKPR-2"
      strReturn = strFormulaPart
      Me.AddHistoryLogEntryStandardValueRule(67675, strReturn, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "T---WHKPR-2")
    End If
    Return strReturn
  End Function

  ''' <summary>
  ''' Case 426 forwards only series 1 to its helper; other series return String.Empty.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case426(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim winProps = New WindowInfo_WNPC426(oFrame)

    If (winProps.iSeriesID = 1) Then
      strReturn = GetWindowPartIDValue_Case426_R67678(AssemblyID, PartID, strReturn, oRule, winProps)
    End If
    Return strReturn
  End Function

  ''' <summary>
  ''' Fixed R---USKBP overwrites rc and is logged as Add; no answers are read.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case426_R67678(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String,
         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC426) As String

    Dim strReturn As String = String.Empty
    If (True) Then
      'Standard value: R---USKBP
      rc = "R---USKBP"
      Me.AddHistoryLogEntryStandardValueRule(67677, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "R---USKBP")

    End If
    Return rc

  End Function

#End Region 'Part 426 - Window Part ID Value
#Region "Part 429 - Window Part ID Value"
  ''' <summary>
  ''' Case 428 ignores series and answers, so every window gets T---GFVWG. oRule is filled in here
  ''' but no call below uses it.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case428(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim strFormulaPart As String = String.Empty

    If (True) Then

      'Standard value: T---GFVWG
      strFormulaPart = "T---GFVWG"
      strReturn = strFormulaPart
      Me.AddHistoryLogEntryStandardValueRule(67733, strReturn, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "T---GFVWG")
    End If
    Return strReturn
  End Function

#End Region 'Part 429 - Window Part ID Value


#Region "Part 419 - Window Part ID Value"
  ''' <summary>
  ''' Case 418 takes its whole value from the custom function GETCURRENTAINST782. The function is
  ''' given a BOMLookupRoutineAttributes built from the window and assembly ID, not a window info
  ''' snapshot. Whatever it returns becomes the part number and is logged through the
  ''' custom-function history entry.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case418(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim strFormulaPart As String = String.Empty

    Dim winProps As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    If (True) Then

      'Custom function: GETCURRENTAINST782
      strFormulaPart = CustomBOMValue("GETCURRENTAINST782", New CustomBOMValueParam(winProps))
      strReturn = strFormulaPart
      Me.AddHistoryLogEntryCustomFunctionRule(67511, strReturn, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "GETCURRENTAINST782")
    End If
    Return strReturn
  End Function

#End Region 'Part 419 - Window Part ID Value
#Region "Part 425 - Window Part ID Value"
  ''' <summary>
  ''' Case 424 starts every window at AWHEELTANDEM, then replaces that with B-L&amp;SWHEEL when the
  ''' lock type answer is exactly "Lift &amp; Slide Handle".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case424(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim strFormulaPart As String = String.Empty

    Dim winProps = New WindowInfo_WNPC424(oFrame)
    If (True) Then

      'Standard value: AWHEELTANDEM
      strFormulaPart = "AWHEELTANDEM"
      strReturn = strFormulaPart
      Me.AddHistoryLogEntryStandardValueRule(67550, strReturn, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "AWHEELTANDEM")
    End If
    ' The override assigns rather than appends, and both steps log Add. A Lift & Slide window
    ' therefore leaves two Add entries in the history, and the second one is the returned value.
    oRule.SetMainProperties(80454, 0, 0, 424, 0, 0)
    ' Meaning: Hardware/Lock Type
    If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QV02_Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then


      'Standard value: B-L&SWHEEL
      strFormulaPart = "B-L&SWHEEL"
      strReturn = strFormulaPart
      Me.AddHistoryLogEntryStandardValueRule(80454, strReturn, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "B-L&SWHEEL")
    End If
    Return strReturn
  End Function

#End Region 'Part 425 - Window Part ID Value
#Region "Part 424 - Window Part ID Value"
  ''' <summary>
  ''' Case 423: S1/8SETBLK is the default, and series 2, 19, 23 and 24 replace it. For example,
  ''' series 19 returns B1/8SETBLK-2, while series 1 returns S1/8SETBLK with a single history entry.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case423(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim strFormulaPart As String = String.Empty

    Dim winProps = New WindowInfo_WNPC423(oFrame)
    If (True) Then
      'Standard value: S1/8SETBLK
      strFormulaPart = "S1/8SETBLK"
      strReturn = strFormulaPart
      Me.AddHistoryLogEntryStandardValueRule(67551, strReturn, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "S1/8SETBLK")

    End If
    If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
      'Standard value: B1/8SETBLK-2
      strFormulaPart = "B1/8SETBLK-2"
      strReturn = strFormulaPart
      ' Logged as Add, not Concatenate, because the series value replaces the default instead of
      ' extending it.
      Me.AddHistoryLogEntryStandardValueRule(89029, strReturn, AssemblyID, -1, PartID, -1, BomHistoryActions.Add,
                           BomHistoryTargets.PartNumber, "B1/8SETBLK-2")
    End If
    Return strReturn
  End Function

#End Region 'Part 424 - Window Part ID Value
#Region "Part 423 - Window Part ID Value"
  ''' <summary>
  ''' Case 421 splits series into two disjoint sets: 4, 5, 21 and 22, versus 2, 6, 19, 23 and 24. At
  ''' most one helper runs, and any other series returns String.Empty.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case421(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    Dim strReturn As String = String.Empty
    Dim oFrame As AWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrille As AGrilleApp = Nothing
    oFrame = SourceWindow
    oWrapping = oFrame.ParentWrapping
    oGrille = oFrame.Grilleapp

    Dim oRule As New BOMRule()
    oRule.Window = oFrame
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrille
    Dim winProps = New WindowInfo_WNPC421(oFrame)
    ' Unlike the other cases, this case's helpers also receive a BOMLookupRoutineAttributes built
    ' for the same window and assembly ID.
    Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    If (winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then
      strReturn = GetWindowPartIDValue_Case421_R67559(AssemblyID, PartID, strReturn, oRule, winProps, oAttributes)
    End If
    If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
      strReturn = GetWindowPartIDValue_Case421_R68840(AssemblyID, PartID, strReturn, oRule, winProps, oAttributes)
    End If
    Return strReturn
  End Function

#End Region 'Part 423 - Window Part ID Value
End Class
