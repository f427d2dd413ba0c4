' Builds bill-of-materials part-ID strings for windows by joining short text fragments chosen from
' window series, product type, assembly ID, question answers and lookup tables. Each case entry
' method binds a new BOMRule to the source window, its parent wrapping and grille app, wraps the
' window in a WindowInfo object, and picks rule methods by series ID. Each rule method takes the
' running string rc, appends fragments in a fixed order and returns it, so call order decides
' fragment order. Every fragment is also written to the BOM history, as Assigned when it replaces
' rc or Appended when it extends it. The same oRule passes down the whole chain and is re-stamped
' with SetMainProperties before each question is read.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.Interface
Imports WeltaRia.Interface.Logging
Imports WeltaRia.Objects
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Generated Methods"

	''' <summary>
	''' Rule chain for case 421. It always starts over at "BH___" and ignores the incoming rc. It
	''' adds one colour letter when the base colour answer matches, always adds "VLH", then adds
	''' exactly one of "S" or "H" by series. Worked example: base colour "White #141" and series 24
	''' gives "BH___" + "W" + "VLH" + "H" = "BH___WVLHH".
	''' </summary>
	Private Function GetWindowPartIDValue_Case421_R80453 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC421, _
		ByVal oAttributes As BOMLookupRoutineAttributes) As String

  Dim aTag As String = String.Empty
  Dim checkRule As Boolean = True

  ' checkRule starts True, so this block always runs and replaces whatever rc held on entry.
  If checkRule = True Then
   aTag = "BH___"
   rc = aTag
   AddHistoryLogEntryStandardValueRule( _
    80464, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Assigned, _
    BomHistoryTargets.Part, _
    "BH___") 
  End If

  ' Stamps oRule with this rule's number and case 421 before the question is read, so the read
  ' happens under rule 80463 rather than an earlier one.
  oRule.SetMainProperties _
   (80463, 0, 0, 421, 0, 0) 

  ' The match is an exact string match. An answer other than the two colours tested here adds no
  ' colour letter, and the two tests cannot both pass, so at most one of "W" or "C" is added.
  checkRule = (CSRuleVariableValue(oRule, New RuleVariable( _
   "QV2_BaseColor_BaseColorAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV2_BaseColor_BaseColorAnswer, _
   RuleSections.General, _
   "Base Color", _
   "Base Color") _
    ) = "White #141")
  If checkRule = True Then
   aTag = "W"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    80463, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "W") 
  End If

  ' Stamps oRule again under rule 80462 for the second colour test.
  oRule.SetMainProperties _
   (80462, 0, 0, 421, 0, 0) 

  checkRule = (CSRuleVariableValue(oRule, New RuleVariable( _
   "QV2_BaseColor_BaseColorAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV2_BaseColor_BaseColorAnswer, _
   RuleSections.General, _
   "Base Color", _
   "Base Color") _
    ) = "Cream White #137")
  If checkRule = True Then
   aTag = "C"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    80462, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "C") 
  End If

  ' Reset to True so "VLH" is added no matter how the colour tests came out.
  checkRule = True
  If checkRule = True Then
   aTag = "VLH"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    86825, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "VLH") 
  End If

  ' True only when the series is neither 19 nor 24. The Else branch makes the result plain
  ' True/False before the append test.
  checkRule = (winProps.iSeriesID <> 19)
  If (checkRule = True AndAlso winProps.iSeriesID<>24) Then
   checkRule = True
  Else
   checkRule = False
  End If
  If checkRule=True then
   aTag = "S"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    86826, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "S") 
  End If

  ' Exact complement of the "S" test above: series 19 or 24 gives "H", every other series gives
  ' "S", so exactly one of the two letters is added.
  checkRule = (winProps.iSeriesID = 19)
  If not checkRule then checkRule = (winProps.iSeriesID = 24)
  If checkRule = True Then
   aTag = "H"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    86827, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "H") 
  End If

  Return rc

 End Function

	''' <summary>
	''' Case 422 returns the fixed part ID "AHF8419270GR" for any window and logs it as an Assigned
	''' value.
	''' </summary>
	Private Function GetWindowPartIDValue_Case422 _
		(ByVal SourceWindow As AWindow, _
		ByVal AssemblyID As Integer, _
		ByVal PartID As Integer) _
		As String

  Dim theSourceWindow As AWindow = SourceWindow
  Dim wrap As MIREVELWrapping = Nothing
  Dim grilleApp As AGrilleApp = Nothing
  Dim rule As BOMRule

  ' SourceWindow must not be Nothing, since its members are read here at once.
  wrap = theSourceWindow.ParentWrapping
  grilleApp = theSourceWindow.Grilleapp
  rule = New BOMRule()
  rule.Window = theSourceWindow
  rule.Wrapping = wrap
  rule.GrilleApp = grilleApp

  Dim aTag As String = String.Empty
  Dim checkRule As Boolean = True
  Dim rc As String = String.Empty

  ' checkRule is True from its declaration, so the constant is always assigned.
  If checkRule = True Then
   aTag = "AHF8419270GR"
   rc = aTag
   AddHistoryLogEntryStandardValueRule( _
    88233, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Assigned, _
    BomHistoryTargets.Part, _
    "AHF8419270GR") 
  End If

  Return rc

 End Function

	''' <summary>
	''' Entry for case 406. It builds the rule context and window info, then runs the rule chain for
	''' series 1 or series 18. A series ID can match only one of the two, and any other series
	''' returns String.Empty.
	''' </summary>
	Private Function GetWindowPartIDValue_Case406 _
		(ByVal SourceWindow As AWindow, _
		ByVal AssemblyID As Integer, _
		ByVal PartID As Integer) _
		As String

  Dim theSourceWindow As AWindow = SourceWindow
  Dim wrap As MIREVELWrapping = Nothing
  Dim grilleApp As AGrilleApp = Nothing
  Dim rule As BOMRule

  wrap = theSourceWindow.ParentWrapping
  grilleApp = theSourceWindow.Grilleapp
  rule = New BOMRule()
  rule.Window = theSourceWindow
  rule.Wrapping = wrap
  rule.GrilleApp = grilleApp

  Dim rc As String = String.Empty
  Dim checkRule As Boolean

  'get window info
  Dim winProps As WindowInfo_WNPC406 = New WindowInfo_WNPC406(theSourceWindow)

  ' rc is still empty here, and both called chains begin with an Assigned value, so the empty
  ' input has no effect on the result.
  checkRule = (winProps.iSeriesID = 1)
  If checkRule = True Then
     rc = GetWindowPartIDValue_Case406_R67086(AssemblyID,PartID,rc,rule,winProps)
  End If
  checkRule = (winProps.iSeriesID = 18)
  If checkRule = True Then
     rc = GetWindowPartIDValue_Case406_R68286(AssemblyID,PartID,rc,rule,winProps)
  End If
  Return rc

 End Function

	''' <summary>
	''' Series-1 chain for case 406: "TV__", the looked-up interior colour code, "#VT", "E", then a
	''' product-type suffix. Worked example: lookup result X and a bay window with screen side
	''' "Left" gives "TV__X#VTE--L".
	''' </summary>
	Private Function GetWindowPartIDValue_Case406_R67086 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC406) As String

  Dim aTag As String = String.Empty
  Dim interiorcolor as string = ""
  Dim checkRule As Boolean = True

  ' Always runs, and starts rc over at "TV__".
  If checkRule = True Then
   aTag = "TV__"
   rc = aTag
   AddHistoryLogEntryStandardValueRule( _
    67085, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Assigned, _
    BomHistoryTargets.Part, _
    "TV__") 
   ' Sets the rule number and lookup properties before the sided interior colour question is read,
   ' so the answer and the lookup are tied to rule 67087.
   oRule.SetMainProperties( _
    67087, 0, 0, 406, 0, 0) 
   oRule.SetLookupProperties( _
    389, _
    453, _
    "Slider Aluminum Interior Color Code Simplified") 
   interiorcolor = _
    CSRuleVariableValue(oRule, New RuleVariable( _
      "QV2_BaseColor_InteriorAluminumBaseColorAnswer", _
      RuleVariableTypes.Question, _
      winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, _
      RuleSections.Sided, _
      "Base Color", _
      "Interior Aluminum Base Color") _
    )
   ' Uses the interior colour answer as the key into lookup attribute "453". Whatever comes back,
   ' including an empty string, is appended as it is.
   aTag = _
    DataAccess.LookupAttribute( _
     interiorcolor, _
     String.Empty, _
     String.Empty, _
     "453")
   rc &= aTag
   ' Logged as a lookup-table rule, so the history keeps the lookup description rather than the
   ' literal fragment.
   AddHistoryLogEntryLookupTableRule( _
    67087, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "Slider Aluminum Interior Color Code Simplified") 
   aTag = "#VT"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    67088, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "#VT") 
   aTag = "E"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    88383, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "E") 
  End If

  ' The three product-type tests are independent Ifs on the same iPType value. Each one matched
  ' calls its own suffix rule, and each receives rc as left by the earlier steps.
  checkRule = (winProps.iPType=ProductTypes.BayWindow)
  If checkRule=True then
     rc = GetWindowPartIDValue_Case406_R85733(AssemblyID,PartID,rc,oRule,winProps)
  End If

  checkRule = (winProps.iPType=ProductTypes.BowWindow)
  If checkRule=True then
     rc = GetWindowPartIDValue_Case406_R85734(AssemblyID,PartID,rc,oRule,winProps)
  End If

  checkRule = (winProps.iPType=ProductTypes.Bow)
  If checkRule=True then
     rc = GetWindowPartIDValue_Case406_R85735(AssemblyID,PartID,rc,oRule,winProps)
  End If

  Return rc

 End Function

	''' <summary>
	''' Bay-window suffix: "--L" or "--R" chosen by the screen side answer. Any other answer, such
	''' as an unanswered side, adds nothing.
	''' </summary>
	Private Function GetWindowPartIDValue_Case406_R85733 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC406) As String

  Dim aTag As String = String.Empty

  ' The rule number is set before each side test, so each answer read is attributed to the rule
  ' that uses it.
  oRule.SetMainProperties _
   (85726, 0, 0, 406, 0, 0) 

  Dim checkRule As Boolean = _
   (CSRuleVariableValue(oRule, New RuleVariable( _
   "QV4_Screen_ScreenSideAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV4_Screen_ScreenSideAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Side") _
    ) = "Left")
  If checkRule = True Then
   aTag = "--L"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    85726, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "--L") 
  End If

  oRule.SetMainProperties _
   (85727, 0, 0, 406, 0, 0) 

  checkRule = _
   (CSRuleVariableValue(oRule, New RuleVariable( _
   "QV4_Screen_ScreenSideAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV4_Screen_ScreenSideAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Side") _
    ) = "Right")
  If checkRule = True Then
   aTag = "--R"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    85727, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "--R") 
  End If

  Return rc

 End Function

	''' <summary>
	''' Bow-window suffix, chosen by assembly ID alone: 127 gives "--L" and 128 gives "--R". Any
	''' other assembly ID adds nothing, and the screen questions are not read.
	''' </summary>
	Private Function GetWindowPartIDValue_Case406_R85734 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC406) As String

  Dim aTag As String = String.Empty

  Dim checkRule As Boolean = _
   (AssemblyID = 127)
  If checkRule = True Then
   aTag = "--L"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    85729, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "--L") 
  End If

  checkRule = _
   (AssemblyID = 128)
  If checkRule = True Then
   aTag = "--R"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    85731, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "--R") 
  End If

  Return rc

 End Function

	''' <summary>
	''' Bow suffix: the mirror image of the bow-window mapping, with 128 giving "--L" and 127 giving
	''' "--R". Keep the two methods distinct when editing.
	''' </summary>
	Private Function GetWindowPartIDValue_Case406_R85735 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC406) As String

  Dim aTag As String = String.Empty

  Dim checkRule As Boolean = _
   (AssemblyID = 128)
  If checkRule = True Then
   aTag = "--L"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    85730, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "--L") 
  End If

  checkRule = _
   (AssemblyID = 127)
  If checkRule = True Then
   aTag = "--R"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    85732, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "--R") 
  End If

  Return rc

 End Function

	''' <summary>
	''' Series-18 chain for case 406: "LV__", the interior colour code, "C", "VT", a digit chosen by
	''' base product type, then "-I" for certain frame vintages. Worked example: lookup X, base type
	''' Bow and vintage "Insulbar Frame" gives "LV__XCVT2-I".
	''' </summary>
	Private Function GetWindowPartIDValue_Case406_R68286 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC406) As String

  Dim aTag As String = String.Empty
  Dim interiorcolor as string = ""
  Dim checkRule As Boolean = True

  ' Always runs, and overwrites rc with "LV__".
  If checkRule = True Then
   aTag = "LV__"
   rc = aTag
   AddHistoryLogEntryStandardValueRule( _
    68283, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Assigned, _
    BomHistoryTargets.Part, _
    "LV__") 
   oRule.SetMainProperties( _
    83587, 0, 0, 406, 0, 0) 
   oRule.SetLookupProperties( _
    389, _
    453, _
    "Slider Aluminum Interior Color Code Simplified") 
   interiorcolor = _
    CSRuleVariableValue(oRule, New RuleVariable( _
      "QV2_BaseColor_InteriorAluminumBaseColorAnswer", _
      RuleVariableTypes.Question, _
      winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, _
      RuleSections.Sided, _
      "Base Color", _
      "Interior Aluminum Base Color") _
    )
   ' Same table-453 interior colour lookup as the series-1 chain, but logged under rule 83587.
   aTag = _
    DataAccess.LookupAttribute( _
     interiorcolor, _
     String.Empty, _
     String.Empty, _
     "453")
   rc &= aTag
   AddHistoryLogEntryLookupTableRule( _
    83587, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "Slider Aluminum Interior Color Code Simplified") 
   aTag = "C"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    83588, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "C") 
   aTag = "VT"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    68285, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "VT") 
  End If

  ' Tests iBasePType, not iPType as the series-1 chain does. A bay window gets its digit from the
  ' screen rules, while Bow and BowWindow get a fixed "2" or "3".
  checkRule = (winProps.iBasePType=ProductTypes.BayWindow)
  If checkRule=True then
     rc = GetWindowPartIDValue_Case406_R68333(AssemblyID,PartID,rc,oRule,winProps)
  End If

  checkRule = (winProps.iBasePType=ProductTypes.Bow)
  If checkRule=True then
   aTag = "2"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    68334, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "2") 
  End If

  checkRule = (winProps.iBasePType=ProductTypes.BowWindow)
  If checkRule=True then
   aTag = "3"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    68335, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "3") 
  End If

  ' Here the case argument is 0 instead of 406 when the rule is stamped for the frame question.
  oRule.SetMainProperties _
   (80154, 0, 0, 0, 0, 0) 

  ' "Unanswered" counts as a match too, so a window with no frame vintage answer still gets "-I".
  ' Any other answer adds nothing.
  checkRule = (CSRuleVariableValue(oRule, New RuleVariable( _
   "QV7_Frame_LumaFrameVintageAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV7_Frame_LumaFrameVintageAnswer, _
   RuleSections.General, _
   "Frame", _
   "Luma Frame Vintage") _
    ) = "Insulbar Frame")
  If not checkRule then checkRule = (CSRuleVariableValue(oRule, New RuleVariable( _
   "QV7_Frame_LumaFrameVintageAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV7_Frame_LumaFrameVintageAnswer, _
   RuleSections.General, _
   "Frame", _
   "Luma Frame Vintage") _
    ) = "Unanswered")
  If checkRule = True Then
     rc = GetWindowPartIDValue_Case406_R80154(AssemblyID,PartID,rc,oRule,winProps)
  End If

  Return rc

 End Function

	''' <summary>
	''' Bay-window digit: "3" or "2" chosen by assembly ID, screen option and screen side. The two
	''' sets of conditions never overlap, so at most one digit is added. Worked example: assembly
	''' 127, "One Screen", side "Left" gives "3", while the same with side "Right" gives "2".
	''' </summary>
	Private Function GetWindowPartIDValue_Case406_R68333 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC406) As String

  Dim aTag As String = String.Empty

  oRule.SetMainProperties _
   (68288, 0, 0, 406, 0, 0) 

  ' AndAlso short-circuits, so the screen option question is read only when the assembly ID
  ' matches.
  Dim checkRule As Boolean = ((AssemblyID = 127) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
   "QV5_Screen_ScreenOptionAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV5_Screen_ScreenOptionAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Option") _
    ) = "One Screen") 
  ' Narrows the first match by side. Each If-not block after it tries the next assembly, option
  ' and side combination only while nothing has matched yet.
  checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
   "QV4_Screen_ScreenSideAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV4_Screen_ScreenSideAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Side") _
    ) = "Left")
  If not checkRule then
   checkRule = ((AssemblyID = 127) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Option") _
     ) = "One Sliding Screen") 
   checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Side") _
     ) = "Left")
  End If
  If not checkRule then
   checkRule = ((AssemblyID = 128) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Option") _
     ) = "One Screen") 
   checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Side") _
     ) = "Right")
  End If
  If not checkRule then
   checkRule = ((AssemblyID = 128) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Option") _
     ) = "One Sliding Screen") 
   checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Side") _
     ) = "Right")
  End If
  ' "None" and "No Screen" lead to "3" for any assembly ID, with no side check.
  If not checkRule then checkRule = CSRuleVariableValue(oRule, New RuleVariable( _
   "QV5_Screen_ScreenOptionAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV5_Screen_ScreenOptionAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Option") _
    ) = "None"
  If not checkRule then checkRule = CSRuleVariableValue(oRule, New RuleVariable( _
   "QV5_Screen_ScreenOptionAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV5_Screen_ScreenOptionAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Option") _
    ) = "No Screen"
  If checkRule = True Then
   aTag = "3"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    68288, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "3") 
  End If

  ' Stamps rule 68289 for the "2" tests, which mirror the "3" tests with the sides swapped.
  oRule.SetMainProperties _
   (68289, 0, 0, 406, 0, 0) 

  checkRule = ((AssemblyID = 127) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
   "QV5_Screen_ScreenOptionAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV5_Screen_ScreenOptionAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Option") _
    ) = "One Screen") 
  checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
   "QV4_Screen_ScreenSideAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV4_Screen_ScreenSideAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Side") _
    ) = "Right")
  If not checkRule then
   checkRule = ((AssemblyID = 127) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Option") _
     ) = "One Sliding Screen") 
   checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Side") _
     ) = "Right")
  End If
  If not checkRule then
   checkRule = ((AssemblyID = 128) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Option") _
     ) = "One Screen") 
   checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Side") _
     ) = "Left")
  End If
  If not checkRule then
   checkRule = ((AssemblyID = 128) AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV5_Screen_ScreenOptionAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV5_Screen_ScreenOptionAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Option") _
     ) = "One Sliding Screen") 
   checkRule = (checkRule AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
    "QV4_Screen_ScreenSideAnswer", _
    RuleVariableTypes.Question, _
    winProps.QV4_Screen_ScreenSideAnswer, _
    RuleSections.General, _
    "Screen", _
    "Screen Side") _
     ) = "Left")
  End If
  ' "Two Screens" and "Two Sliding Screens" lead to "2" for any assembly ID and any side.
  If not checkRule then checkRule = CSRuleVariableValue(oRule, New RuleVariable( _
   "QV5_Screen_ScreenOptionAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV5_Screen_ScreenOptionAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Option") _
    ) = "Two Screens"
  If not checkRule then checkRule = CSRuleVariableValue(oRule, New RuleVariable( _
   "QV5_Screen_ScreenOptionAnswer", _
   RuleVariableTypes.Question, _
   winProps.QV5_Screen_ScreenOptionAnswer, _
   RuleSections.General, _
   "Screen", _
   "Screen Option") _
    ) = "Two Sliding Screens"
  If checkRule = True Then
   aTag = "2"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    68289, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "2") 
  End If

  Return rc

 End Function

	''' <summary>
	''' Appends "-I" without any further test. Callers decide whether it applies.
	''' </summary>
	Private Function GetWindowPartIDValue_Case406_R80154 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC406) As String

  Dim aTag As String = String.Empty
  Dim checkRule As Boolean = True

  If checkRule = True Then
   aTag = "-I"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    80158, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "-I") 
  End If

  Return rc

 End Function

	''' <summary>
	''' Entry for case 407, with the same shape as case 406: series 1 or 18 picks the chain, and any
	''' other series returns an empty string.
	''' </summary>
	Private Function GetWindowPartIDValue_Case407 _
		(ByVal SourceWindow As AWindow, _
		ByVal AssemblyID As Integer, _
		ByVal PartID As Integer) _
		As String

  Dim theSourceWindow As AWindow = SourceWindow
  Dim wrap As MIREVELWrapping = Nothing
  Dim grilleApp As AGrilleApp = Nothing
  Dim rule As BOMRule

  wrap = theSourceWindow.ParentWrapping
  grilleApp = theSourceWindow.Grilleapp
  rule = New BOMRule()
  rule.Window = theSourceWindow
  rule.Wrapping = wrap
  rule.GrilleApp = grilleApp

  Dim rc As String = String.Empty
  Dim checkRule As Boolean

  'get window info
  Dim winProps As WindowInfo_WNPC407 = New WindowInfo_WNPC407(theSourceWindow)

  checkRule = (winProps.iSeriesID = 1)
  If checkRule = True Then
     rc = GetWindowPartIDValue_Case407_R67096(AssemblyID,PartID,rc,rule,winProps)
  End If
  checkRule = (winProps.iSeriesID = 18)
  If checkRule = True Then
     rc = GetWindowPartIDValue_Case407_R68292(AssemblyID,PartID,rc,rule,winProps)
  End If
  Return rc

 End Function

	''' <summary>
	''' Series-1 chain for case 407: "TV__", the looked-up exterior colour code, "#VT", "E", then a
	''' product-type suffix method that receives and returns rc.
	''' </summary>
	Private Function GetWindowPartIDValue_Case407_R67096 _
		(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		ByVal oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC407) As String

  Dim aTag As String = String.Empty
  Dim exteriorcolor as string = ""
  Dim checkRule As Boolean = True

  If checkRule = True Then
   aTag = "TV__"
   rc = aTag
   AddHistoryLogEntryStandardValueRule( _
    67091, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Assigned, _
    BomHistoryTargets.Part, _
    "TV__") 
   oRule.SetMainProperties( _
    67092, 0, 0, 407, 0, 0) 
   oRule.SetLookupProperties( _
    404, _
    487, _
    "Slider Aluminum Exterior Color Code Simplified") 
   ' Reads the sided exterior aluminium colour answer, which serves as the key into lookup
   ' attribute "487".
   exteriorcolor = _
    CSRuleVariableValue(oRule, New RuleVariable( _
      "QV2_BaseColor_ExteriorAluminumBaseColorAnswer", _
      RuleVariableTypes.Question, _
      winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, _
      RuleSections.Sided, _
      "Base Color", _
      "Exterior Aluminum Base Color") _
    )
   aTag = _
    DataAccess.LookupAttribute( _
     exteriorcolor, _
     String.Empty, _
     String.Empty, _
     "487")
   rc &= aTag
   AddHistoryLogEntryLookupTableRule( _
    67092, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "Slider Aluminum Exterior Color Code Simplified") 
   aTag = "#VT"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    67093, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "#VT") 
   aTag = "E"
   rc &= aTag
   AddHistoryLogEntryStandardValueRule( _
    88381, _
    rc, _
    AssemblyID, -1, _
    PartID, -1, _
    BomHistoryActions.Appended, _
    BomHistoryTargets.Part, _
    "E") 
  End If

  ' Three independent product-type tests on iPType, each handing the running rc to its own suffix
  ' rule.
  checkRule = (winProps.iPType=ProductTypes.BayWindow)
  If checkRule=True then
     rc = GetWindowPartIDValue_Case407_R85718(AssemblyID,PartID,rc,oRule,winProps)
  End If

  checkRule = (winProps.iPType=ProductTypes.BowWindow)
  If checkRule=True then
     rc = GetWindowPartIDValue_Case407_R85720(AssemblyID,PartID,rc,oRule,winProps)
  End If

  checkRule = (winProps.iPType=ProductTypes.Bow)
  If checkRule=True then
     rc = GetWindowPartIDValue_Case407_R85723(AssemblyID,PartID,rc,oRule,winProps)
  End If

  Return rc

 End Function

#End Region

End Class
