' Builds a part-number string for window case 193 by checking a fixed sequence of rule conditions
' against the window's question answers in winProps and adding a short code for each rule that
' fires. GetWindowPartIDValue_Case193_R80242 starts the string, then branches on the slider screen
' color answer into one of two paint-answer dispatchers, R80498 or R80499, each of which picks one
' color-letter routine. R85047 separately adds a two-letter color suffix. The string is passed by
' value as rc, so every routine returns the extended string and each caller must assign it back.
' Before most conditions the shared oRule is set to that rule's number, and every code that is
' written is recorded with AddHistoryLogEntryStandardValueRule.
Imports ZALDETIA.Protocol
Imports ZALDETIA.DataServices
Imports ZALDETIA.DataConnector
Imports ZALDETIA.BusinessLayer
Imports WeltaRia.CSharpRuleInterpreter

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Part ID Generated Function"
#Region "Case: 193"
   ''' <summary>
   ''' Appends a two-letter color suffix chosen from the paint color and interior color answers. The
   ''' three conditions are checked independently, so a brown paint color with a black interior
   ''' color appends both codes, giving rc &amp; "BRBK". VW is the exact negation of the BR and BK
   ''' conditions taken together, so it is appended only when neither of them fired.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case193_R85047(ByVal AssemblyID As Integer,   ByVal PartID As Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      ' Holds only the code of the rule being applied; rc carries the accumulated result.
      Dim sRuleCodeValue As String = string.Empty
       '---85048-BR- 
       oRule.SetMainProperties(85048, 0, 0,     193, 0, 0)
       ' Each condition is preceded by SetMainProperties with its own rule number, and the history
       ' entry below logs that same number. Either answer being brown is enough for BR.
       If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse  CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV19_ColorFinish_InteriorColorAnswer,  RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown" ) Then
            sRuleCodeValue = "BR" 
             rc = rc & sRuleCodeValue
             ' The history entry receives rc after the append, so it records the whole string
             ' built so far; the new code alone is passed as the last argument.
             Me.AddHistoryLogEntryStandardValueRule(85048, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "BR")
       End If
       '---85049-BK- 
       oRule.SetMainProperties(85049, 0, 0,     193, 0, 0)
       ' Independent of the BR check above, not an Else branch, so BK can follow BR in the same
       ' call.
       If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse  CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV19_ColorFinish_InteriorColorAnswer,  RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black" ) Then
            sRuleCodeValue = "BK" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(85049, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "BK")
       End If
       '---88295-VW- 
       oRule.SetMainProperties(88295, 0, 0,     193, 0, 0)
       ' All four comparisons must hold. For example, paint color "A-23 gentek black" fails the
       ' second test, so VW is skipped because BK has already fired.
       If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV19_ColorFinish_InteriorColorAnswer,  RuleSections.None, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso  CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_InteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV19_ColorFinish_InteriorColorAnswer,  RuleSections.None, "Color / Finish", "Interior Color")) <> "A-23 gentek black" ) Then
            sRuleCodeValue = "VW" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(88295, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "VW")
       End If
      Return rc
   End Function
#End Region
#Region "Case: 193"
   ''' <summary>
   ''' Top of the case-193 part number: resets rc to a category prefix, adds an optional color
   ''' letter through one of two dispatchers, then appends the fixed PLVC segment, an optional
   ''' screen marker and a final L. Example: the slider screen follows the exterior panel color,
   ''' paint is "No", the exterior base color is "White (K-1285)", iBasePType is 24 and the screen
   ''' side is "Right". The string then grows "LV__" → "LV__W" → "LV__WPLVC" → "LV__WPLVC-" →
   ''' "LV__WPLVC-L".
   ''' </summary>
   Private Function GetWindowPartIDValue_Case193_R80242(ByVal AssemblyID As Integer,   ByVal PartID As Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim sRuleCodeValue As String = string.Empty
       '---68257-LV__- 
       If (True) Then
            sRuleCodeValue = "LV__" 
             ' A plain assignment, unlike every later rule, so whatever rc held on entry is
             ' discarded. This rule is logged as CATRULE rather than VALUERULE.
             rc = sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(68257, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CATRULE, BomHistoryTargets.PARTNUMBER, "LV__")
       End If
       '---80498-
       oRule.SetMainProperties(80498, 0, 0,     0, 0, 0)
        ' The dispatch rules pass 0 as the fourth SetMainProperties argument where the value rules
        ' pass 193. The two slider-color branches test answers that cannot both match, so at most
        ' one dispatcher runs. Any other answer adds no color letter.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer",  RuleVariableTypes.Question, winProps.QV17_Screen_SliderScreenColorAnswer,  RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color"  ) Then
          rc = GetWindowPartIDValue_Case193_R80498(ASSEMBLYID, PARTID, rc, oRule, winProps, oAttributes)
       End If	  
	   '--80499
       oRule.SetMainProperties(80499, 0, 0,     0, 0, 0)
        ' "Unanswered" is grouped with "Follow Interior Panel Color", so a missing slider color
        ' answer takes the interior-panel path.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer",  RuleVariableTypes.Question, winProps.QV17_Screen_SliderScreenColorAnswer,  RuleSections.None, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_SliderScreenColorAnswer",  RuleVariableTypes.Question, winProps.QV17_Screen_SliderScreenColorAnswer,  RuleSections.None, "Screen", "Slider Screen Color ")) = "Unanswered"  ) Then
          rc = GetWindowPartIDValue_Case193_R80499(ASSEMBLYID, PARTID, rc, oRule, winProps, oAttributes)
       End If	  
	   '---85763-PLVC- 
       If (True) Then
            ' Unconditional, so PLVC always follows the color letter, or follows LV__ directly
            ' when no color routine appended anything. The If (True) blocks skip
            ' SetMainProperties, so oRule keeps the previous rule's settings, but nothing here
            ' reads it.
            sRuleCodeValue = "PLVC" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(85763, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "PLVC")
       End If
       '---87036-- 
       oRule.SetMainProperties(87036, 0, 0,     193, 0, 0)
       ' The '-' and 'Q' markers split as follows. Base type 24 splits on the screen side alone.
       ' Base type 25 with "One Sliding Screen" splits the same way. "Two Sliding Screens" depends
       ' on AssemblyID: 39 gives '-' and 24 gives 'Q'. The clauses of this rule and of 87037
       ' cannot both hold, so at most one marker is appended. None is appended for other base
       ' types, for other screen options, or for two screens with any other AssemblyID.
       If ((winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer",  RuleVariableTypes.Question, winProps.QV15_Screen_ScreenSideAnswer,  RuleSections.None, "Screen", "Screen Side")) <> "Left") OrElse (winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer",  RuleVariableTypes.Question, winProps.QV14_Screen_ScreenOptionAnswer,  RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer",  RuleVariableTypes.Question, winProps.QV15_Screen_ScreenSideAnswer,  RuleSections.None, "Screen", "Screen Side")) <> "Left") OrElse (AssemblyID = 39 AndAlso winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer",  RuleVariableTypes.Question, winProps.QV14_Screen_ScreenOptionAnswer,  RuleSections.None, "Screen", "Screen Option")) = "Two Sliding Screens") ) Then
            sRuleCodeValue = "-" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(87036, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "-")
       End If
       '---87037-Q- 
       oRule.SetMainProperties(87037, 0, 0,     193, 0, 0)
       ' Mirror of 87036 with the side test inverted. For example, iBasePType 25 with "One Sliding
       ' Screen" and side "Left" appends Q.
       If ((winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer",  RuleVariableTypes.Question, winProps.QV15_Screen_ScreenSideAnswer,  RuleSections.None, "Screen", "Screen Side")) = "Left") OrElse (winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer",  RuleVariableTypes.Question, winProps.QV14_Screen_ScreenOptionAnswer,  RuleSections.None, "Screen", "Screen Option")) = "One Sliding Screen" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer",  RuleVariableTypes.Question, winProps.QV15_Screen_ScreenSideAnswer,  RuleSections.None, "Screen", "Screen Side")) = "Left") OrElse (AssemblyID = 24 AndAlso winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer",  RuleVariableTypes.Question, winProps.QV14_Screen_ScreenOptionAnswer,  RuleSections.None, "Screen", "Screen Option")) = "Two Sliding Screens") ) Then
            sRuleCodeValue = "Q" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(87037, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "Q")
       End If
       '---85767-L- 
       If (True) Then
            ' Unconditional final segment, so the returned string always ends in L.
            sRuleCodeValue = "L" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(85767, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "L")
       End If
      Return rc
   End Function
#End Region
#Region "Case: 193"
   ''' <summary>
   ''' Chooses the color letter when the slider screen follows the exterior panel. Paint answers
   ''' "No" and "Interior" take the exterior aluminum base color (R85051), while "Exterior" and both
   ''' "Yes" answers take the paint color or exterior color answers (R85052). The two answer sets do
   ''' not overlap, so at most one helper runs; any other paint answer leaves rc unchanged.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case193_R80498(ByVal AssemblyID As Integer,   ByVal PartID As Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        '--85051
      oRule.SetMainProperties(85051, 0, 0, 0, 0, 0)
      ' These are the answers for which the exterior base color is read instead of a paint color.
      If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" Then
         rc = GetWindowPartIDValue_Case193_R85051(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      '--85052
      oRule.SetMainProperties(85052, 0, 0, 0, 0, 0)
      ' Three answers, each matching exactly one of the listed strings, route to the paint-color
      ' letter routine.
      If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
         rc = GetWindowPartIDValue_Case193_R85052(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      Return rc
   End Function
#End Region
#Region "Case: 193"
   ''' <summary>
   ''' Appends one letter, B, K, A or W, for the exterior aluminum base color. A single answer is
   ''' compared with four distinct strings, so at most one letter is added, and an unmatched answer
   ''' adds none. For example, "Clear Anodized" turns "LV__" into "LV__A".
   ''' </summary>
   Private Function GetWindowPartIDValue_Case193_R85051(ByVal AssemblyID As Integer,   ByVal PartID As Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim sRuleCodeValue As String = string.Empty
       '---80202-B- 
       oRule.SetMainProperties(80202, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" ) Then
            sRuleCodeValue = "B" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(80202, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "B")
       End If
       '---82457-K- 
       oRule.SetMainProperties(82457, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" ) Then
            sRuleCodeValue = "K" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(82457, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "K")
       End If
       '---84403-A- 
       oRule.SetMainProperties(84403, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" ) Then
            sRuleCodeValue = "A" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(84403, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "A")
       End If
       '---80501-W- 
       oRule.SetMainProperties(80501, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" ) Then
            sRuleCodeValue = "W" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(80501, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "W")
       End If
      ' rc comes back with at most one letter added.
      Return rc
   End Function
#End Region
#Region "Case: 193"
   ''' <summary>
   ''' Picks the letter from the paint color or exterior color answer. It appends B if either answer
   ''' is brown, K if either is black, and W only when neither is. If the two answers name different
   ''' ones of these colors, B and K are both appended, in that order.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case193_R85052(ByVal AssemblyID As Integer,   ByVal PartID As Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim sRuleCodeValue As String = string.Empty
       '---85053-B- 
       oRule.SetMainProperties(85053, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse  CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer,  RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" ) Then
            sRuleCodeValue = "B" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(85053, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "B")
       End If
       '---85054-K- 
       oRule.SetMainProperties(85054, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse  CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer,  RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black" ) Then
            sRuleCodeValue = "K" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(85054, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "K")
       End If
       '---88297-W- 
       oRule.SetMainProperties(88297, 0, 0,     193, 0, 0)
       ' Exact negation of the B and K conditions combined, so W serves as the default letter when
       ' no named color matched.
       If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer",  RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer,  RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer,  RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso  CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer",  RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer,  RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" ) Then
            sRuleCodeValue = "W" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(88297, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "W")
       End If
      Return rc
   End Function
#End Region
#Region "Case: 193"
   ''' <summary>
   ''' Interior counterpart of R80498. Paint answers "No" and "Exterior" take the interior aluminum
   ''' base color (R85056), while "Interior" and both "Yes" answers go to R85058. Compared with
   ''' R80498, "Interior" and "Exterior" swap groups.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case193_R80499(ByVal AssemblyID As Integer,   ByVal PartID As Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       '--85056
      oRule.SetMainProperties(85056, 0, 0, 0, 0, 0)
      ' The answers for which the interior base color letter is used.
      If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior" Then
         rc = GetWindowPartIDValue_Case193_R85056(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      '--85058
      oRule.SetMainProperties(85058, 0, 0, 0, 0, 0)
      ' Mutually exclusive with the test above, so only one of the two helpers can run for a given
      ' paint answer.
      If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
         rc = GetWindowPartIDValue_Case193_R85058(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
      End If
      Return rc
   End Function
#End Region
#Region "Case: 193"
   ''' <summary>
   ''' Same mapping as R85051 (B, K, A, W), but reads the interior aluminum base color answer and
   ''' logs under its own rule numbers. At most one letter is appended, and an unmatched answer
   ''' leaves rc as it was.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case193_R85056(ByVal AssemblyID As Integer,   ByVal PartID As Integer, ByVal rc as String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC193, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
      Dim sRuleCodeValue As String = string.Empty
       '---80500-B- 
       oRule.SetMainProperties(80500, 0, 0,     193, 0, 0)
       ' For example, "Commercial Brown (K-7390)" appends B, and the entry logged under 80500
       ' shows the extended rc.
       If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" ) Then
            sRuleCodeValue = "B" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(80500, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "B")
       End If
       '---82458-K- 
       oRule.SetMainProperties(82458, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" ) Then
            sRuleCodeValue = "K" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(82458, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "K")
       End If
       '---85057-A- 
       oRule.SetMainProperties(85057, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" ) Then
            sRuleCodeValue = "A" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(85057, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "A")
       End If
       '---80203-W- 
       oRule.SetMainProperties(80203, 0, 0,     193, 0, 0)
       If (CSRuleVariableValue(oRule, New RuleVariable("QV18_BaseColor_InteriorAluminumBaseColorAnswer",  RuleVariableTypes.Question, winProps.QV18_BaseColor_InteriorAluminumBaseColorAnswer,  RuleSections.None, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" ) Then
            sRuleCodeValue = "W" 
             rc = rc & sRuleCodeValue
             Me.AddHistoryLogEntryStandardValueRule(80203, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUERULE, BomHistoryTargets.PARTNUMBER, "W")
       End If
      ' Returned to R80499, which passes the value back to R80242 before PLVC is appended.
      Return rc
   End Function
#End Region
#End Region

End Class
