' Builds catalog part-number strings for window slider parts under rule case 66, with one private
' function per target rule; each takes the running rc and returns the composed value. Each
' function first sets a fixed prefix. It then appends a segment that DataAccess.LookupAttribute
' finds from a winProps question answer, or it replaces or extends rc when answers match color
' literals. Before each lookup or condition chain, oRule is reset with SetMainProperties to the
' rule id of that step, and that step's history entry passes the same id. Every change to rc is
' followed by an AddHistoryLogEntry call that records the new rc.
Imports System.Data.SqlClient
Imports System.Data.Common 'Provides the ability to iterate through recordsets
Imports ZALDETIA.DataObjects

Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials

   ''' <summary>
   ''' Returns R900, a segment looked up from the base color answer, and then VHSCKPR, unless a
   ''' later color block replaces the whole value. Each replacement block assigns rc outright, so
   ''' the last block whose condition holds decides the result. The incoming rc is always
   ''' overwritten by the first block.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case66_R69841(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC66, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       'Bill Of Materials rule Case 372-450: EP140_Interior-Exterior Partition
       'Case 450: 'Window Slider PVC Base Color: R900 PVC - Base Color / Resource Option PVC Base Color
       'Evaluate Rule Parameters & Compose TargetValue/Attribute
       Dim TargetValue As String = String.Empty 'For use when value or attribute is looked up, blank if value is filled in Default Rule
       ' Holds the base color answer that becomes the key for the attribute lookup.
       Dim ParameterLiteralValuesString As String 'For use when parameters need to be made using rule variable literals

       ParameterLiteralValuesString = "" 'This case statement is used when the window slider value is looked up or when the value is derived from variables and not simply specified
       ' Starts True, so the opening block always runs; the same flag is then reused for each
       ' color condition below.
       Dim result1 As Boolean = True '  A bit of a waste of time
       If result1 Then
           TargetValue = "R900"
           ' Assigning rather than appending drops whatever rc the caller passed in.
           rc = TargetValue
           AddHistoryLogEntryStandardValueRule(69840, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "R900")
           ' Sets the rule id before the lookup properties and the variable read, so oRule carries
           ' 72371, which is the id the lookup history entry below also passes.
           oRule.SetMainProperties(72371, 0, 0, 66, 0, 0)
           oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
           ' This read passes RuleSections.BaseColor, whereas every condition check further down
           ' passes RuleSections.Ignore.
           ParameterLiteralValuesString = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
           ' The lookup is keyed by the answer string and by 450, which matches the lookup id just
           ' set on oRule. The result is appended, so with a hypothetical result AB the value
           ' becomes R900AB and then R900ABVHSCKPR.
           TargetValue = DataAccess.LookupAttribute(ParameterLiteralValuesString, String.Empty, String.Empty, "450")
           rc = rc & TargetValue
           ' Logged as AddCharacters, unlike the prefix, because this step extends rc rather than
           ' replacing it.
           AddHistoryLogEntryLookupTableRule(72371, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "Slider PVC Base Color Code")
           TargetValue = "VHSCKPR"
           rc = rc & TargetValue
           AddHistoryLogEntryStandardValueRule(72370, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "VHSCKPR")
       End If
       ' Resetting oRule before each chain makes every CSRuleVariableValue in that chain run with
       ' the id of the block it belongs to, and the matching history entry passes the same id.
       oRule.SetMainProperties(86341, 0, 0, 66, 0, 0)
       ' The If Not lines that follow act as an OR chain: each later test runs only while result1
       ' is still False, so evaluation stops at the first match. The exterior aluminum answer is
       ' tested against two literal spellings of the same brown.
       result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
       ' AndAlso reads the exterior color only when the paint answer is Exterior; the next line
       ' accepts the same color when the paint answer says exterior and interior differ.
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Ignore, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Ignore, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
       ' This alternative checks the paint color question instead of the exterior color question.
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.Ignore, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
       If result1 Then
           TargetValue = "R900BRHSCKPR"
           ' Replaces the composed R900 value outright; if the black, slate or cream white block
           ' also matches further down, its value wins.
           rc = TargetValue
           ' Logged as AddStandardValue because rc is set here rather than extended.
           AddHistoryLogEntryStandardValueRule(86341, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "R900BRHSCKPR")
       End If
       oRule.SetMainProperties(86342, 0, 0, 66, 0, 0)
       ' Same OR chain as the brown block but with black literals; it runs whether or not brown
       ' matched.
       result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Ignore, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Ignore, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.Ignore, "Color / Finish", "Paint Color")) = "A-23 gentek black"
       If result1 Then
           TargetValue = "R900BKHSCKPR"
           ' Overwrites any brown result from the block above.
           rc = TargetValue
           AddHistoryLogEntryStandardValueRule(86342, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "R900BKHSCKPR")
       End If
       oRule.SetMainProperties(87067, 0, 0, 66, 0, 0)
       ' Slate is tested with only one base-color spelling, so this chain has four alternatives
       ' instead of five.
       result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Ignore, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Ignore, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintAnswer, RuleSections.Ignore, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.Ignore, "Color / Finish", "Paint Color")) = "A-33 gentek slate"
       If result1 Then
           TargetValue = "R900SLHSCKPR"
           rc = TargetValue
           AddHistoryLogEntryStandardValueRule(87067, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "R900SLHSCKPR")
       End If
       ' Checked last and keyed on the base color question rather than the exterior aluminum
       ' answer, so a Cream White #137 answer yields T900WHHSCKPR even when an earlier block
       ' matched. Example: exterior Black (A23) together with base color Cream White #137 returns
       ' T900WHHSCKPR.
       oRule.SetMainProperties(72369, 0, 0, 66, 0, 0)
       result1 = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV4_BaseColor_BaseColorAnswer, RuleSections.Ignore, "Base Color", "Base Color")) = "Cream White #137"
       If result1 Then
           TargetValue = "T900WHHSCKPR"
           rc = TargetValue
           AddHistoryLogEntryStandardValueRule(72369, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "T900WHHSCKPR")
       End If
       ' Returns whatever the last assignment left; with no color match this is the looked-up R900
       ' composition.
       Return rc
   End Function

   ''' <summary>
   ''' Returns T900, then the segment looked up from the exterior aluminum base color answer, then
   ''' HSCKPR. There are no conditional blocks, so the caller's rc is always replaced.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case66_R67070(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC66, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       'Bill Of Materials rule Case 372-451: EP140_Interior-Exterior Partition
       'Case 451: 'Window Slider Aluminum Exterior Color Code/Frame: T900 / Resource Option Aluminum Exterior Color Code
       'Evaluate Rule Parameters & Compose TargetValue/Attribute
       Dim TargetValue As String = String.Empty 'For use when value or attribute is looked up, blank if value is filled in Default Rule
       Dim ParameterLiteralValuesString As String 'For use when parameters need to be made using rule variable literals

       ParameterLiteralValuesString = "" 'This case statement is used when the window slider value is looked up or when the value is derived from variables and not simply specified
       ' The flag is True from the start, so this block always runs.
       Dim result1 As Boolean = True '  A bit of a waste of time
       If result1 Then
           TargetValue = "T900"
           rc = TargetValue
           ' Logged as AddStandardValue because it sets rc; the two later steps log AddCharacters
           ' because they append.
           AddHistoryLogEntryStandardValueRule(67069, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "T900")
           ' Rule id 67071 is set before the lookup properties and the answer read, so the lookup
           ' history entry below shares that id.
           oRule.SetMainProperties(67071, 0, 0, 66, 0, 0)
           oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
           ' Reads the exterior aluminum answer with RuleSections.BaseColor; the returned string
           ' is the lookup key.
           ParameterLiteralValuesString = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
           ' Lookup id 451 matches the one set on oRule. With a hypothetical result CD, rc becomes
           ' T900CD and then T900CDHSCKPR.
           TargetValue = DataAccess.LookupAttribute(ParameterLiteralValuesString, String.Empty, String.Empty, "451")
           rc = rc & TargetValue
           AddHistoryLogEntryLookupTableRule(67071, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "Slider Aluminum Exterior Color Code")
           TargetValue = "HSCKPR"
           ' The suffix is appended after the lookup, so the looked-up segment always sits between
           ' T900 and HSCKPR.
           rc = rc & TargetValue
           AddHistoryLogEntryStandardValueRule(67072, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "HSCKPR")
       End If
       Return rc
   End Function

   ''' <summary>
   ''' Composes L---, an optional two-letter color code, and SHSKEEPER. Unlike the other two
   ''' functions, the color blocks here append rather than replace, so their order fixes the order
   ''' of the characters.
   ''' </summary>
   Private Function GetWindowPartIDValue_Case66_R82833(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC66, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
       'Bill Of Materials rule Case 372-452: EP140_Interior-Exterior Partition
       'Case 452: 'Assembly Slider Color
       'Evaluate Rule Parameters & Compose TargetValue/Attribute
       Dim TargetValue As String = String.Empty 'For use when value or attribute is looked up, blank if value is filled in Default Rule

       Dim result1 As Boolean = True '  A bit of a waste of time
       If result1 Then
           TargetValue = "L---"
           ' Discards the caller's rc; every later step appends to this prefix.
           rc = TargetValue
           AddHistoryLogEntryStandardValueRule(68244, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "L---")
       End If
       oRule.SetMainProperties(85554, 0, 0, 66, 0, 0)
       ' Each alternative pairs a base color with the screen answer. Follow Exterior Panel Color
       ' tests the exterior aluminum answer, while Follow Interior Panel Color and Unanswered test
       ' the interior one. Example: exterior White (K-1285) with Follow Exterior Panel Color gives
       ' L---WH, and finally L---WHSHSKEEPER.
       result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Unanswered"
       If result1 Then
           TargetValue = "WH"
           ' Appended, not assigned, so the code follows the L--- prefix.
           rc = rc & TargetValue
           AddHistoryLogEntryStandardValueRule(85554, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "WH")
       End If
       oRule.SetMainProperties(85555, 0, 0, 66, 0, 0)
       ' Commercial Brown (K-7390) and Black (K-90421) both lead to BK, so this chain has six
       ' alternatives covering both colors under the three screen cases.
       result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Unanswered"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Unanswered"
       ' Under each screen answer only one base color value is tested. Given one answer per
       ' question, and provided CSRuleVariableValue returns the same value for the same question,
       ' at most one of the WH, BK and AN blocks can match.
       If result1 Then
           TargetValue = "BK"
           rc = rc & TargetValue
           AddHistoryLogEntryStandardValueRule(85555, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "BK")
       End If
       oRule.SetMainProperties(85556, 0, 0, 66, 0, 0)
       ' Clear Anodized gives AN under the same three screen cases as the other colors.
       result1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Exterior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Follow Interior Panel Color"
       If Not result1 Then result1 = CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Ignore, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Screen_SliderScreenColorAnswer", RuleVariableTypes.Question, winProps.QV11_Screen_SliderScreenColorAnswer, RuleSections.Ignore, "Screen", "Slider Screen Color ")) = "Unanswered"
       If result1 Then
           TargetValue = "AN"
           rc = rc & TargetValue
           AddHistoryLogEntryStandardValueRule(85556, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "AN")
       End If
       ' Resetting the flag to True makes the suffix unconditional, so an order with no color
       ' match still returns L---SHSKEEPER.
       result1 = True 'A bit of a waste of time
       If result1 Then
           TargetValue = "SHSKEEPER"
           rc = rc & TargetValue
           AddHistoryLogEntryStandardValueRule(82838, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddCharacters, NonCS_BillOfMaterials.BomHistoryTargets.Catalog, "SHSKEEPER")
       End If
       ' The returned value always starts with L--- and ends with SHSKEEPER, with at most one
       ' color code between them under the condition noted above.
       Return rc
   End Function

End Class
