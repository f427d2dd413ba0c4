' Computes bill-of-materials output text for a window: a color code under the 478 rule group, and
' two readings of the Screen Handle Height question. The 478 entry function runs a fixed sequence
' of rules and hands series-specific groups to four helper functions. Each helper takes the
' current result and returns either that result or a replacement, so the last rule that matches
' decides the output. Every rule first passes its rule number to the shared BOMRule through
' SetMainProperties and reads answers from the WindowInfo_WNAIV478 snapshot through
' CSRuleVariableValue. When a rule matches, it writes a history entry under the same number. The
' two later functions are independent: each wraps the source window in lookup attributes and reads
' one screen question.
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports WeltaRia
Imports WeltaRia.VSA

Partial Public Class GeneratedScript_BillOfMaterials
 Inherits NonCS_BillOfMaterials

#Region "Generated Instruction Logic"

#Region "Instruction Case Statements"

 ''' <summary>
 ''' Entry point for the 478 rules. rc comes in from the caller and each rule that fires replaces
 ''' it, so the order of the rules is their order of precedence. Example: a series 19 window with
 ''' base color "White #141" first gets "W141". The table 503 lookup then overwrites that, and a
 ''' paint answer of "Yes (Exterior and Interior Same)" overwrites it again. If nothing fires, the
 ''' incoming rc is returned unchanged.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case478_R68223(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV478) As String


   ' Holds only the latest rule's candidate value; rc is what carries the result from rule to
   ' rule.
   Dim returnVal As String = String.Empty

   ' Holds the raw answer text that is passed as the key of a table lookup.
   Dim TempVar As String = ""

   ' Quick Doors and Windows
   oRule.SetMainProperties(68224, 0, 478, 0, 0, 0)
   ' Rules 68224 and 68225 compare exact base color strings, so at most one of them fires, and any
   ' other base color leaves rc untouched.
   If _
   (CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV9_BaseColor_BaseColorAnswer, , "Base Color", "Base Color")) = "White #141") Then
     returnVal = "W141"

     rc = returnVal
     ' The rule number, the new rc and the literal output are logged together, so the history
     ' shows which rule produced the value.
     AddHistoryLogEntryStandardValueRule(68224, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "W141")
   End If

   oRule.SetMainProperties(68225, 0, 478, 0, 0, 0)
   If _
  (CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV9_BaseColor_BaseColorAnswer, , "Base Color", "Base Color")) = "Cream White #137") Then
     returnVal = "W137"

     rc = returnVal
     AddHistoryLogEntryStandardValueRule(68225, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "W137")
   End If

   ' Series 18 and series 1 each get their own color helper. The helper receives rc, so the
   ' earlier W141 or W137 value survives when none of its rules match.
   If (winProps.iSeriesID = 18) Then
     rc = GetWindowInstructionValue_Case478_R72517(AssemblyID, InstructionID, rc, oRule, winProps)
   End If

   If (winProps.iSeriesID = 1) Then
     rc = GetWindowInstructionValue_Case478_R72514(AssemblyID, InstructionID, rc, oRule, winProps)
   End If

   oRule.SetMainProperties(71971, 0, 478, 0, 0, 0)

   ' Series 19 and 24 take their value from lookup table 503, keyed by the exterior aluminum color
   ' answer. SetLookupProperties receives the same 503 that LookupAttribute is given as text.
   If ((winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24)) Then
     oRule.SetLookupProperties(415, 503, "Slider Bellevue Prestige Aluminium Colors")
     TempVar = CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Exterior Aluminum Base Color"))
     ' Whatever the lookup returns, including an empty result, replaces rc; the earlier value is
     ' not kept as a fallback.
     returnVal = Me.DataAccess.LookupAttribute(TempVar, String.Empty, String.Empty, "503")

     rc = returnVal
     AddHistoryLogEntryLookupTableRule(71971, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Slider Bellevue Prestige Aluminium Colors")
   End If

   ' Runs for every series except 18, including 1, 19 and 24, so an exterior paint lookup can
   ' override the values chosen above.
   If Not (winProps.iSeriesID = 18) Then
     rc = GetWindowInstructionValue_Case478_R72519(AssemblyID, InstructionID, rc, oRule, winProps)
   End If

   ' Series 18 uses R72521 instead, which also weighs the screen configuration answer.
   If (winProps.iSeriesID = 18) Then
     rc = GetWindowInstructionValue_Case478_R72521(AssemblyID, InstructionID, rc, oRule, winProps)
   End If

   ' Placed last, so an identical interior and exterior paint choice overrides every earlier rule
   ' for all series.
   oRule.SetMainProperties(68228, 0, 478, 0, 0, 0)


   If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
     ' Table 88 is keyed by the paint color answer rather than by the exterior color answer that
     ' the table 166 rules use.
     oRule.SetLookupProperties(68, 88, "Paint Color")
     TempVar = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV6_ColorFinish_PaintColorAnswer, RuleSections.Lookup, "Color / Finish", "Paint Color"))
     returnVal = Me.DataAccess.LookupAttribute(TempVar, String.Empty, String.Empty, "88")

     rc = returnVal
     AddHistoryLogEntryLookupTableRule(68228, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Paint Color")
   End If

   ' Returns the last assigned value, which is the caller's own rc when no rule matched.
   Return rc
 End Function


 ''' <summary>
 ''' Picks a named color for series 18 from the aluminum base colors and the screen color answer. In
 ''' each condition AndAlso binds tighter than OrElse, so there are three alternatives. The first is
 ''' the exterior color with a screen that follows the exterior panel. The second is the interior
 ''' color with a screen that follows the interior panel. The third is a half door with that
 ''' interior color.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case478_R72517(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV478) As String


   Dim returnVal As String = String.Empty

   ' Bellevue Bi-focal
   oRule.SetMainProperties(80196, 0, 478, 0, 0, 0)
   If _
   (CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_SliderScreenColorAnswer, , "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color") OrElse _
   (CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_InteriorAluminumBaseColorAnswer, , "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_SliderScreenColorAnswer, , "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color") OrElse _
   (CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV15_Frame_CompleteDoorAnswer, , "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_InteriorAluminumBaseColorAnswer, , "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)") Then
     ' Any one of the three alternatives is enough to set "White".
     returnVal = "White"

     rc = returnVal
     AddHistoryLogEntryStandardValueRule(80196, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "White")
   End If


   ' Same three-way test for the brown code. Because it runs after the white rule, a window that
   ' matches both ends as "Brown", for example an exterior White with an exterior-following screen
   ' on a half door with an interior Brown.
   oRule.SetMainProperties(80197, 0, 478, 0, 0, 0)
   If _
  (CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_SliderScreenColorAnswer, , "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color") OrElse _
    (CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_InteriorAluminumBaseColorAnswer, , "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_SliderScreenColorAnswer, , "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color") OrElse _
   (CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV15_Frame_CompleteDoorAnswer, , "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_InteriorAluminumBaseColorAnswer, , "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
     returnVal = "Brown"

     rc = returnVal
     AddHistoryLogEntryStandardValueRule(80197, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Brown")
   End If


   ' Black is checked last, so it wins over white and brown when alternatives for several colors
   ' match.
   oRule.SetMainProperties(82845, 0, 478, 0, 0, 0)
   If _
   (CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_SliderScreenColorAnswer, , "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color") OrElse _
   (CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_InteriorAluminumBaseColorAnswer, , "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV12_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV12_Screen_SliderScreenColorAnswer, , "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color") OrElse _
   (CSRuleVariableValue(oRule, New RuleVariable("QV15_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV15_Frame_CompleteDoorAnswer, , "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV13_BaseColor_InteriorAluminumBaseColorAnswer, , "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)") Then
     returnVal = "Black"

     rc = returnVal
     AddHistoryLogEntryStandardValueRule(82845, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Black")
   End If

   ' A window with none of these three base colors returns the rc it received.
   Return rc
 End Function


 ''' <summary>
 ''' Series 1 helper. It applies a case-insensitive substring test to the exterior aluminum color,
 ''' so any answer containing "white" in any casing yields "White".
 ''' </summary>
 Private Function GetWindowInstructionValue_Case478_R72514(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV478) As String


   Dim returnVal As String = String.Empty

   ' Vinyl Extrusion
   oRule.SetMainProperties(68226, 0, 478, 0, 0, 0)
   ' IsNullOrEmpty is tested first because AndAlso short-circuits. This keeps IndexOf from being
   ' called on a Nothing answer, which would throw.
   If _
    (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")).IndexOf("White", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
     returnVal = "White"

     rc = returnVal
     AddHistoryLogEntryStandardValueRule(68226, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "White")
   End If

   ' Runs after the white test even though its rule number is lower, so an answer containing both
   ' words ends as "Brown". Position in the code, not rule number, sets precedence. An answer
   ' containing neither word leaves rc as received.
   oRule.SetMainProperties(67049, 0, 478, 0, 0, 0)
   If _
    (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV10_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")).IndexOf("Brown", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
     returnVal = "Brown"

     rc = returnVal
     AddHistoryLogEntryStandardValueRule(67049, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Brown")
   End If

   Return rc
 End Function


 ''' <summary>
 ''' Applies the exterior paint color for windows outside series 18. It fires only when the paint
 ''' answer is exactly "Exterior" or "Yes (Exterior and Interior Different)", and resolves the color
 ''' answer through table 166.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case478_R72519(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV478) As String


   Dim returnVal As String = String.Empty

   Dim TempVar As String = ""


   oRule.SetMainProperties(68227, 0, 478, 0, 0, 0)


   If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
     oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
     TempVar = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Exterior Color"))
     ' As in the other lookups, the table result replaces rc even when it is empty.
     returnVal = Me.DataAccess.LookupAttribute(TempVar, String.Empty, String.Empty, "166")

     rc = returnVal
     AddHistoryLogEntryLookupTableRule(68227, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Paint Exterior Color")
   End If

   Return rc
 End Function


 ''' <summary>
 ''' Series 18 paint helper that also depends on the Luma screen configuration answer.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case478_R72521(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV478) As String


   Dim returnVal As String = String.Empty

   Dim TempVar As String = ""

   oRule.SetMainProperties(72520, 0, 478, 0, 0, 0)
   ' Fires when the screen configuration is "Unanswered" or "Exterior Track" and the paint answer
   ' is "Exterior" or the different-sides answer. The four AndAlso pairs spell out all four of
   ' those combinations.
   If _
   (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_LumaScreenConfigurationAnswer, , "Screen", "Luma Screen Configuration")) = "Unanswered") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior") OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_LumaScreenConfigurationAnswer, , "Screen", "Luma Screen Configuration")) = "Exterior Track") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior") OrElse _
   (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_LumaScreenConfigurationAnswer, , "Screen", "Luma Screen Configuration")) = "Unanswered") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_LumaScreenConfigurationAnswer, , "Screen", "Luma Screen Configuration")) = "Exterior Track") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
     oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
     TempVar = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Exterior Color"))
     returnVal = Me.DataAccess.LookupAttribute(TempVar, String.Empty, String.Empty, "166")

     rc = returnVal
     AddHistoryLogEntryLookupTableRule(72520, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Paint Exterior Color")
   End If


   ' Requires "Interior Track", which the previous rule never accepts, so at most one of the two
   ' lookups fires per call. With "Interior Track" and paint "Exterior", neither fires and rc
   ' passes through unchanged.
   oRule.SetMainProperties(84705, 0, 478, 0, 0, 0)
   If _
   (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_LumaScreenConfigurationAnswer, , "Screen", "Luma Screen Configuration")) = "Interior Track") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior") OrElse _
      (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_LumaScreenConfigurationAnswer, , "Screen", "Luma Screen Configuration")) = "Interior Track") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV2_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
     ' Interior colors come from table 89, keyed by the interior color answer.
     oRule.SetLookupProperties(69, 89, "Paint Interior Color")
     TempVar = CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV17_ColorFinish_InteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Interior Color"))
     returnVal = Me.DataAccess.LookupAttribute(TempVar, String.Empty, String.Empty, "89")

     rc = returnVal
     AddHistoryLogEntryLookupTableRule(84705, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Paint Interior Color")
   End If

   ' Returns the looked-up color, or the incoming rc when both screen and paint tests fail.
   Return rc
 End Function

 ''' <summary>
 ''' Returns, as text, the current float value of the Screen Handle Height question in the Screen
 ''' category for the given window, and logs it under rule 68821.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case815(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

   'Output page from "Jamb and Opening" category.
   'Window, Get Question Float Value
   Dim rc As String = String.Empty
   Dim oLookupAttribs As BOMLookupRoutineAttributes

   Dim oWindow As AWindow = SourceWindow
   Dim oWrap As MIREVELWrapping = Nothing
   Dim oGrille As AGrilleApp = Nothing

   ' Reading ParentWrapping dereferences SourceWindow, so a Nothing window throws here before any
   ' question is read.
   oWrap = oWindow.ParentWrapping
   oGrille = oWindow.Grilleapp


   ' The rule object records the window, its wrapping and its grille app; the question read below
   ' goes through oLookupAttribs instead.
   Dim oRule As New BOMRule()
   '!    <ImportAssign To="Window" Source="SourceWindow" DataType="ComponentReference" Expression="@Screen_Window"/>
   oRule.Window = oWindow

   '!    <ImportAssign To="Wrapping" Source="@Screen_Window.WindowAWrap" DataType="ComponentReference" Expression="@Screen_Window.WindowAWrap"/>
   oRule.Wrapping = oWrap
   '!    <ImportAssign To="GrilleApp" Source="@Screen_Window.WindowAGrille" DataType="ComponentReference" Expression="@Screen_Window.WindowAGrille"/>
   oRule.GrilleApp = oGrille
   '!    <DeclareVar Name="varPanelHeight" Type="Length" DefaultValue="720"/>
   Dim varPanelHeight As String = String.Empty

   ' The question read below is scoped by the window and assembly held in these attributes.
   oLookupAttribs = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
   ' The selector is the constant 2, so the Case Else branch always runs and Case 1 is never
   ' taken.
   Select Case 2
     Case 1 ' any constants
       ' nothing
     Case Else ' Expression
       '  <Assign To="varPanelHeight" Source="GetWindowQuestionCurrentFloatValue(@Screen_Window, &quot;Screen&quot;, &quot;Screen Handle Height&quot;)" DataType="Length" Expression="GetWindowQuestionCurrentFloatValue(@Screen_Window, &quot;Screen&quot;, &quot;Screen Handle Height&quot;)"/>
       varPanelHeight = GetWindowQuestionCurrentFloatValue(oLookupAttribs, "Screen", "Screen Handle Height")
       ' varPanelHeight's empty starting value is always replaced just above, so rc is exactly
       ' what the question read returned.
       rc = varPanelHeight
       ' The trailing category and question names record which answer this history entry refers
       ' to.
       AddHistoryLogEntryVirtualFunctionRule(68821, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Get Question Float Value (Window)", "Screen", "Screen Handle Height")
   End Select



   ' Returns whatever text the float read produced, with no further conversion.
   Return rc
 End Function

 ''' <summary>
 ''' Same flow as the float reader above, but it returns the current answer's backend name for
 ''' Screen Handle Height and logs it under rule 69043. Here varPanelHeight holds answer-name text,
 ''' not a length.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case826(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

   'Output page from "Jamb and Opening" category.
   'Window, Get Question Current Answer Backend Name
   Dim rc As String = String.Empty
   Dim oLookupAttribs As BOMLookupRoutineAttributes

   Dim oWindow As AWindow = SourceWindow
   Dim oWrap As MIREVELWrapping = Nothing
   Dim oGrille As AGrilleApp = Nothing

   ' As in the float reader, a Nothing window throws at this dereference.
   oWrap = oWindow.ParentWrapping
   oGrille = oWindow.Grilleapp


   Dim oRule As New BOMRule()
   '!    <ImportAssign To="Window" Source="SourceWindow" DataType="ComponentReference" Expression="@Screen_Window"/>
   oRule.Window = oWindow

   '!    <ImportAssign To="Wrapping" Source="@Screen_Window.WindowAWrap" DataType="ComponentReference" Expression="@Screen_Window.WindowAWrap"/>
   oRule.Wrapping = oWrap
   '!    <ImportAssign To="GrilleApp" Source="@Screen_Window.WindowAGrille" DataType="ComponentReference" Expression="@Screen_Window.WindowAGrille"/>
   oRule.GrilleApp = oGrille
   '!    <DeclareVar Name="varPanelHeight" Type="Length" DefaultValue="720"/>
   Dim varPanelHeight As String = String.Empty

   ' Built per call from the same window and assembly, so the two question readers share no state.
   oLookupAttribs = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
   ' Constant selector again, so only the Case Else branch can run.
   Select Case 2
     Case 1 ' any constants
       ' nothing
     Case Else ' Expression
       '  <Assign To="varPanelHeight" Source="GetWindowQuestionCurrentAnswerBackendName(@Screen_Window, &quot;Screen&quot;, &quot;Screen Handle Height&quot;)" DataType="Length" Expression="GetWindowQuestionCurrentAnswerBackendName(@Screen_Window, &quot;Screen&quot;, &quot;Screen Handle Height&quot;)"/>
       varPanelHeight = GetWindowQuestionCurrentAnswerBackendName(oLookupAttribs, "Screen", "Screen Handle Height")
       rc = varPanelHeight
       ' The history entry names the question and category so this backend-name output can be told
       ' apart from the float reading logged by rule 68821.
       AddHistoryLogEntryVirtualFunctionRule(69043, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Output, BomHistoryTargets.ComponentSequence, "Get Question Current Answer Backend Name (Window)", "Screen", "Screen Handle Height")
   End Select



   ' Returns the backend name exactly as read.
   Return rc
 End Function

#End Region '  Instruction Case Statements

#End Region '  Generated Instruction Logic


End Class
