Imports System.Data.OleDb

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Code"
#Region "80_Bill Of Materials Functions"

#Region "GetPartIDValue Functions"
''' <summary>
''' Builds the part number for case 563 from the rc passed in. rc is ByVal, so the caller must
''' use the returned string. For series 1 and assembly 173 the result is "TV__", then the
''' exterior colour code, then "CPA-", then "F".
''' </summary>
Private Function GetWindowPartIDValue_Case563_R83765(ByVal AssemblyID As Integer, _
                     ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC563) As String

    Dim sqlString As String = String.Empty
    Dim value As String = ""

    '***Start - Rule# 83758 Series 1 Rule Description:   ************** 
    If winProps.iSeriesID = 1 Then
        ' This assigns rather than appends, so the caller's value is replaced. For any series
        ' other than 1 or 18, everything below appends to whatever rc held on entry.
        sqlString = "TV__"
        rc = sqlString
        AddHistoryLogEntryStandardValueRule(83758, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "TV__")
    End If
    '***End - Rule# 83758 Series 1********************************* 

    '***Start - Rule# 83759 Series 18 Rule Description:   **************** 
    If winProps.iSeriesID = 18 Then
        sqlString = "LV__"
        rc = sqlString
        AddHistoryLogEntryStandardValueRule(83759, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "LV__")
    End If
    '***End - Rule# 83759 Series 18******************************************* 

    '***Start - Rule# 83760 Aws 173, 172 Rule Description:   ****************** 
    'Rule Criteria - IF: QV4_BaseColor_ExteriorAluminumBaseColorAnswer(Base Color - Exterior Aluminum Base Color)='your choice'
    oRule.SetMainProperties(83760, 0, 0, 563, 0, 0)
    ' Main properties are set before this test, so the rule identity changes even when the
    ' assembly does not match. Assemblies 172 and 173 take the exterior colour, and 174 and
    ' 175 take the interior colour below.
    If AssemblyID = 173 OrElse _
       AssemblyID = 172 Then
        ' Lookup setter 451 must match the "451" passed to LookupAttribute two lines down.
        ' Changing only one of them logs a different table from the one read.
        oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
        value = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
        sqlString = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value, String.Empty, String.Empty, "451")
        rc &= sqlString
        AddHistoryLogEntryLookupTableRule(83760, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "Slider Aluminum Exterior Color Code")
    End If
    '***End - Rule# 83760 Aws 173, 172********************************* 


    '***Start - Rule# 83761 Aws 175, 174 Rule Description:   ****************** 
    'Rule Criteria - IF: QV5_BaseColor_InteriorAluminumBaseColorAnswer(Base Color - Interior Aluminum Base Color) = 'Your Choice'
    oRule.SetMainProperties(83761, 0, 0, 563, 0, 0)
    ' The assembly sets for this rule and the one above do not overlap, so at most one colour
    ' code is appended. Other assemblies get no colour code before "CPA-".
    If AssemblyID = 175 OrElse _
       AssemblyID = 174 Then
        ' Setter 452 here must match the "452" passed to LookupAttribute below.
        oRule.SetLookupProperties(388, 452, "Slider Aluminum Interior Color Code")
        value = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Interior Aluminum Base Color"))
        sqlString = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value, String.Empty, String.Empty, "452")
        rc &= sqlString
        AddHistoryLogEntryLookupTableRule(83761, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "Slider Aluminum Interior Color Code")
    End If
    '***End - Rule# 83761 Aws 175, 174********************************* 

    '***Start - Rule# 83762 This Rule appends the Colour code "CPA-" Rule Description:   ****************** 
    If True Then
        ' This is appended for every assembly, after any colour code. The colour code
        ' therefore always sits before "CPA-".
        sqlString = "CPA-"
        rc &= sqlString
        AddHistoryLogEntryStandardValueRule(83762, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "CPA-")
    End If
    '***End - Rule# 83762 This Rule appends the Colour code "CPA-" ********************************* 

    '***Start - Rule# 83763 Aws 173, 175 Rule Description:   ****************** 
    If AssemblyID = 173 OrElse _
    AssemblyID = 175 Then
        ' F goes to 173 and 175, and M goes to 172 and 174, so each of these assemblies gets
        ' exactly one suffix. Any other assembly ends with "CPA-".
        sqlString = "F"
        rc &= sqlString
        AddHistoryLogEntryStandardValueRule(83763, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "F")
    End If
    '***End - Rule# 83763 Aws 173, 175********************************* 

    '***Start - Rule# 83764 Aws 172, 174 Rule Description:   ****************** 
    If AssemblyID = 172 OrElse _
    AssemblyID = 174 Then
        sqlString = "M"
        rc &= sqlString
        AddHistoryLogEntryStandardValueRule(83764, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "M")
    End If
    '***End - Rule# 83764 Aws 172, 174********************************* 

    Return rc
End Function
''' <summary>
''' Builds "AH__", then the table 450 base colour code, then "CIBX6". The result depends only on
''' the Base Color answer.
''' </summary>
Private Function GetWindowPartIDValue_Case553(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    ' The function name serves as the running result, and each rule below appends to it. If
    ' the lookup returns an empty string, the number is just "AH__CIBX6".
    GetWindowPartIDValue_Case553 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    ' SourceWindow must not be Nothing, because ParentWrapping and Grilleapp are read from it
    ' below.
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = ""

    '***Start - Rule# 72156 This Rule sets the Base Part Number "AH__" Rule Description:  **************
    Dim winProps As New WindowInfo_WNPC553(myWindow)
    If True Then
        sqlString = "AH__"
        GetWindowPartIDValue_Case553 = sqlString
        AddHistoryLogEntryStandardValueRule(72156, GetWindowPartIDValue_Case553, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "AH__")

        '***Start - Rule# 72158 Rule Description:   ************** 
        'Rule Criteria - IF: QV2_BaseColor_BaseColorAnswer(Base Color - Base Color)='your choice'
        'Find a row in Table 'Slider PVC Base Color Code' where 
        '	'PVC Base Color' equals (the answer of) 'Base Color' (true)
        'Set the part color to the setter value of 'PVC Base Color Code' (the setter value 450) from the found row
        oRule.SetMainProperties(72158, 0, 0, 553, 0, 0)
        ' Setter 450 must match the "450" passed to LookupAttribute below.
        oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
        value = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
        sqlString = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value, String.Empty, String.Empty, "450")
        GetWindowPartIDValue_Case553 &= sqlString
        AddHistoryLogEntryLookupTableRule(72158, GetWindowPartIDValue_Case553, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "Slider PVC Base Color Code")
        '***End - Rule# 72158 ******************************************* 

        sqlString = "CIBX6"
        ' This is appended after the colour code, so the code sits between "AH__" and "CIBX6".
        GetWindowPartIDValue_Case553 &= sqlString
        ' This step is logged under rule 72157 although it sits inside the 72156 block. Its
        ' history entry carries that id.
        AddHistoryLogEntryStandardValueRule(72157, GetWindowPartIDValue_Case553, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "CIBX6")
    End If
    '***End - Rule# 72156 ********************************************* 

End Function

''' <summary>
''' Builds "AH__", then the table 450 base colour code, then "VIB6". This case shares the "AH__"
''' base with Case553 and differs only in the trailing text.
''' </summary>
Private Function GetWindowPartIDValue_Case552(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case552 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = ""

    '***Start - Rule# 86798 This Rule sets the Base Part Number "AH__" Rule Description:  ************** 
    Dim winProps As New WindowInfo_WNPC552(myWindow)
    If True Then
        sqlString = "AH__"
        GetWindowPartIDValue_Case552 = sqlString
        AddHistoryLogEntryStandardValueRule(86798, GetWindowPartIDValue_Case552, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "AH__")

        '***Start - Rule# 72160 Rule Description:   ************** 
        'Rule Criteria - IF: QV2_BaseColor_BaseColorAnswer(Base Color - Base Color)='your choice'
        'Find a row in Table 'Slider PVC Base Color Code' where 
        '	'PVC Base Color' equals (the answer of) 'Base Color' (true)
        'Set the part color to the setter value of 'PVC Base Color Code' (the setter value 450) from the found row
        oRule.SetMainProperties(72160, 0, 0, 552, 0, 0)
        ' Setter 450 must match the "450" passed to LookupAttribute below.
        oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
        value = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
        sqlString = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value, String.Empty, String.Empty, "450")
        GetWindowPartIDValue_Case552 &= sqlString
        AddHistoryLogEntryLookupTableRule(72160, GetWindowPartIDValue_Case552, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "Slider PVC Base Color Code")
        '***End - Rule# 72160 ******************************************* 

        sqlString = "VIB6"
        GetWindowPartIDValue_Case552 &= sqlString
        AddHistoryLogEntryStandardValueRule(72161, GetWindowPartIDValue_Case552, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "VIB6")
    End If
    '***End - Rule# 86798********************************************* 

End Function

''' <summary>
''' Builds the number in a fixed order: base, optional "A" prefix, colour or series letter,
''' "VIEA", and optional "-C". Series 18 gives "AA___WVIEA", and series 1 gives "AA___CVIEA".
''' </summary>
Private Function GetWindowPartIDValue_Case554(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case554 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = ""

    '***Start - Rule# 89381 This Rule sets Base Part Number "A___" Rule Description:   ************** 
    Dim winProps As New WindowInfo_WNPC554(myWindow)
    If True Then
        sqlString = "A___"
        GetWindowPartIDValue_Case554 = sqlString
        AddHistoryLogEntryStandardValueRule(89381, GetWindowPartIDValue_Case554, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "A___")
    End If
    '***End - Rule# 89381*************************************************

    '***Start - Rule# 89382 This Rule prepends the character "A" Rule Description:   ************** 
    If winProps.iSeriesID <> 21 AndAlso _
       winProps.iSeriesID <> 22 AndAlso _
       winProps.iSeriesID <> 23 AndAlso _
       winProps.iSeriesID <> 24 Then
        sqlString = "A"
        ' This is a prepend, so it must run after the base is set. "A___" becomes "AA___" for
        ' every series except 21 to 24, which keep "A___".
        GetWindowPartIDValue_Case554 = sqlString & GetWindowPartIDValue_Case554
        AddHistoryLogEntryStandardValueRule(89382, GetWindowPartIDValue_Case554, AssemblyID, -1, PartID, -1, BomHistoryActions.Preprend, BomHistoryTargets.Part, "A")

    End If
    '***End - Rule# 89382******************************** 


    '***Start - Rule# 73074 Rule Description:   ************** 
    'Rule Criteria - IF: QV2_BaseColor_BaseColorAnswer(Base Color - Base Color)='your choice'
    'Find a row in Table 'Slider PVC Base Color Code' where 
    '	'PVC Base Color' equals (the answer of) 'Base Color' (true)
    'Set the part color to the setter value of 'PVC Base Color Code' (the setter value 450) from the found row
    oRule.SetMainProperties(73074, 0, 0, 554, 0, 0)

    ' Series 1 and 18 skip the colour lookup and get a fixed letter from the two rules below
    ' instead. Every other series gets the table 450 code at this point.
    If winProps.iSeriesID <> 18 AndAlso _
       winProps.iSeriesID <> 1 Then
        oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
        value = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
        sqlString = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value, String.Empty, String.Empty, "450")
        GetWindowPartIDValue_Case554 &= sqlString
        AddHistoryLogEntryLookupTableRule(73074, GetWindowPartIDValue_Case554, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "Slider PVC Base Color Code")
    End If
    '***End - Rule# 73074******************************************* 

    '***Start - Rule# 73432 This Rule appends the character "W" Rule Description:   ************** 
    If winProps.iSeriesID = 18 Then
        ' Series 18 is one of the two series that skipped the colour lookup, so this letter
        ' takes the colour code's place.
        sqlString = "W"
        GetWindowPartIDValue_Case554 &= sqlString
        AddHistoryLogEntryStandardValueRule(73432, GetWindowPartIDValue_Case554, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "W")
    End If
    '***End - Rule# 73432******************************** 

    '***Start - Rule# 73433 This Rule appends the character "C" Rule Description:   ************** 
    If winProps.iSeriesID = 1 Then
        ' Series 1 gets "C" where other series get the table 450 colour code.
        sqlString = "C"
        GetWindowPartIDValue_Case554 &= sqlString
        AddHistoryLogEntryStandardValueRule(73433, GetWindowPartIDValue_Case554, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "C")
    End If
    '***End - Rule# 73433******************************** 

    If True Then

        ' This is appended for every series, after the colour code or series letter.
        sqlString = "VIEA"
        GetWindowPartIDValue_Case554 &= sqlString
        AddHistoryLogEntryStandardValueRule(73075, GetWindowPartIDValue_Case554, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "VIEA")
    End If
    '***End - Rule# 73075********************************************* 

    '***Start - Rule# 89354 This rules adds the Handle String "-C" when the selected QV4_Frame_JambWidthAnswer='Other (Jamb Extension Included) 
    ' and the QV5_Frame_OtherJambExtensionWidthAnswer='Custom' and the QV6_Frame_CustomJambOverallWidthFloatValue > 9.75 . Rule Description:  **************
    If winProps.iSeriesID = 21 OrElse _
        winProps.iSeriesID = 22 OrElse _
        winProps.iSeriesID = 23 OrElse _
       winProps.iSeriesID = 24 Then
        ' This must stay last so that "-C" ends the number. For series 22 with a 10.0 custom
        ' jamb the result is "A___" plus the colour code plus "VIEA-C".
        GetWindowPartIDValue_Case554 = GetWindowPartIDValue_Case554_R89355(AssemblyID, PartID, GetWindowPartIDValue_Case554, oRule, winProps)

    End If
    '***End - Rule# 89354 ******************************** 
End Function


''' <summary>
''' Appends "-C" to rc only when the jamb width is "Other (Jamb Extension Included)", the
''' extension is "Custom", and the overall custom width exceeds 9.75. Otherwise rc is returned
''' unchanged.
''' </summary>
Private Function GetWindowPartIDValue_Case554_R89355(ByVal AssemblyID As Integer, _
                   ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC554) As String

    Dim sqlString As String = String.Empty


    ' The main properties carry rule 89354, the same id used for the history entry below.
    oRule.SetMainProperties(89354, 0, 0, 554, 0, 0)
    ' AndAlso short-circuits, so CDbl runs only after both text answers match. CDbl throws on
    ' a value that cannot be read as a number.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
        (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso _
        (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) > 9.75) Then

        ' The test is strictly greater than 9.75. A custom width of exactly 9.75 adds nothing,
        ' and 9.76 adds "-C".
        sqlString = "-C"
        rc &= sqlString
        AddHistoryLogEntryStandardValueRule(89354, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, "-C")
    End If

    Return rc
End Function
''' <summary>
''' Always returns "PTO_NOVATECH", whatever the answers are.
''' </summary>
Private Function GetWindowPartIDValue_Case555(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case555 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = String.Empty

    '***Start - Rule# 73217 This Rule sets the Base Part Number "PTO_NOVATECH" Rule Description:   ************** 
    If True Then
        value = "PTO_NOVATECH"
        GetWindowPartIDValue_Case555 = value
        AddHistoryLogEntryStandardValueRule(73217, GetWindowPartIDValue_Case555, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "PTO_NOVATECH")

    End If
    '***End - Rule# 73217********************************************* 

End Function
''' <summary>
''' Always returns "PTO_NOVATECH", the same number as Case555, whatever the answers are.
''' </summary>
Private Function GetWindowPartIDValue_Case556(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case556 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = String.Empty

    '***Start - Rule# 73218 This Rule sets the Base Part Number "PTO_NOVATECH" Rule Description:   ************** 
    If True Then
        value = "PTO_NOVATECH"
        GetWindowPartIDValue_Case556 = value
        AddHistoryLogEntryStandardValueRule(73218, GetWindowPartIDValue_Case556, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "PTO_NOVATECH")

    End If
    '***End - Rule# 73218********************************************* 

End Function
''' <summary>
''' Builds "HH___", then the frame colour code from table 382, then "VSTT".
''' </summary>
Private Function GetWindowPartIDValue_Case557(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case557 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = ""

    '***Start - Rule# 73454 This Rule sets the Base Part Number "HH___" Rule Description:   ************** 
    Dim winProps As New WindowInfo_WNPC557(myWindow)
    If True Then
        sqlString = "HH___"
        GetWindowPartIDValue_Case557 = sqlString
        AddHistoryLogEntryStandardValueRule(73454, GetWindowPartIDValue_Case557, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "HH___")

        '***Start - Rule# 73455 Rule Description:   ************** 
        'Rule Criteria - IF: QV2_ColorFinish_FrameOptionsColorAnswer(Color / Finish - Frame Options Color)='your choice'
        oRule.SetMainProperties(73455, 0, 0, 557, 0, 0)
        ' Setter 382 must match the "382" passed to LookupAttribute below. This case reads the
        ' EntranceDoor frame table, not the slider table.
        oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
        value = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.BaseColor, "Color / Finish", "Frame Options Color"))
        sqlString = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(value, String.Empty, String.Empty, "382")
        GetWindowPartIDValue_Case557 &= sqlString
        AddHistoryLogEntryLookupTableRule(73455, GetWindowPartIDValue_Case557, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "Frame PVC Color Code (EntranceDoor)")
        '***End - Rule# 73455 ******************************************* 

        sqlString = "VSTT"
        ' This is appended after the frame colour code, so the code sits between "HH___" and
        ' "VSTT".
        GetWindowPartIDValue_Case557 &= sqlString
        AddHistoryLogEntryStandardValueRule(73456, GetWindowPartIDValue_Case557, AssemblyID, -1, PartID, -1, BomHistoryActions.Append, BomHistoryTargets.Part, _
                             "VSTT")
    End If
    '***End - Rule# 73454********************************************* 

End Function
''' <summary>
''' Returns "ACENTERLOCKWH" for the white interior colours and "ACENTERLOCKBK" for any other
''' interior colour.
''' </summary>
Private Function GetWindowPartIDValue_Case545(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case545 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = String.Empty

    '***Start - Rule# 71743 This Rule sets the Base Part Number "ACENTERLOCKWH" Rule Description:   ************** 
    Dim winProps As New WindowInfo_WNPC545(myWindow)
    ' This is the default. The rule below overwrites it unless the interior colour is one of
    ' the two whites.
    If True Then
        value = "ACENTERLOCKWH"
        GetWindowPartIDValue_Case545 = value
        AddHistoryLogEntryStandardValueRule(71743, GetWindowPartIDValue_Case545, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "ACENTERLOCKWH")
    End If
    '***End - Rule# 71743********************************************* 

    '***Start - Rule# 81940 Rule Description:   ************** 
    'Rule Criteria - IF: QV2_BaseColor_InteriorAluminumBaseColorAnswer(Base Color - Interior Aluminum Base Color) <> 'White #141' and <> 'White (K-1285)'
    oRule.SetMainProperties(81940, 0, 0, 545, 0, 0)
    ' Not binds looser than =, so each test reads Not (answer = "White #141"). An empty or
    ' unmatched answer passes both tests and gives the BK part.
    If Not CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Frame, "Base Color", "Interior Aluminum Base Color")) = "White #141" AndAlso _
        Not CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Frame, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" Then
        ' This replaces the WH number and is logged as Add, not Append. WH therefore survives
        ' only for the two white interior colours, so this rule must stay after the default.
        value = "ACENTERLOCKBK"
        GetWindowPartIDValue_Case545 = value
        AddHistoryLogEntryStandardValueRule(81940, GetWindowPartIDValue_Case545, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "ACENTERLOCKBK")
    End If
    '***End - Rule# 81940********************************************* 
End Function
''' <summary>
''' Same pattern as Case545. It returns "ACENTERLOCKKPRWH" for the two white interior colours
''' and "ACENTERLOCKKPRBK" otherwise.
''' </summary>
Private Function GetWindowPartIDValue_Case546(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case546 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = String.Empty

    '***Start - Rule# 71744 This Rule sets the Base Part Number "ACENTERLOCKKPRWH" Rule Description:   ************** 
    Dim winProps As New WindowInfo_WNPC546(myWindow)
    If True Then
        value = "ACENTERLOCKKPRWH"
        GetWindowPartIDValue_Case546 = value
        AddHistoryLogEntryStandardValueRule(71744, GetWindowPartIDValue_Case546, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "ACENTERLOCKKPRWH")
    End If
    '***End - Rule# 71744********************************************* 

    '***Start - Rule# 81941 Rule Description:   ************** 
    'Rule Criteria - IF: QV2_BaseColor_InteriorAluminumBaseColorAnswer(Base Color - Interior Aluminum Base Color) <> 'White #141' and <> 'White (K-1285)'
    oRule.SetMainProperties(81941, 0, 0, 546, 0, 0)
    ' As in Case545, Not wraps the whole comparison, so any answer other than the two whites,
    ' including an empty one, selects the BK part.
    If Not CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Frame, "Base Color", "Interior Aluminum Base Color")) = "White #141" AndAlso _
        Not CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Frame, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" Then
        ' This replaces the KPR white number outright. Moving it above the default would make
        ' every window get WH.
        value = "ACENTERLOCKKPRBK"
        GetWindowPartIDValue_Case546 = value
        AddHistoryLogEntryStandardValueRule(81941, GetWindowPartIDValue_Case546, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "ACENTERLOCKKPRBK")
    End If
    '***End - Rule# 81941********************************************* 

End Function
''' <summary>
''' Returns "SSCREWHSCBP" for series 18 and "RSCREWRPA" for every other series.
''' </summary>
Private Function GetWindowPartIDValue_Case547(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case547 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = String.Empty

    '***Start - Rule# 84550 This Rule sets the Base Part Number "RSCREWRPA" Rule Description:   ************** 
    Dim winProps As New WindowInfo_WNPC547(myWindow)
    ' This test and the series 18 test below are complements, so exactly one assignment runs.
    ' Both log as Add.
    If winProps.iSeriesID <> 18 Then
        value = "RSCREWRPA"
        GetWindowPartIDValue_Case547 = value
        AddHistoryLogEntryStandardValueRule(84550, GetWindowPartIDValue_Case547, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "RSCREWRPA")
    End If
    '***End - Rule# 84550********************************************* 

    '***Start - Rule# 84548 This Rule sets the Base Part Number "SSCREWHSCBP" Rule Description:   ************** 
    If winProps.iSeriesID = 18 Then
        value = "SSCREWHSCBP"
        GetWindowPartIDValue_Case547 = value
        AddHistoryLogEntryStandardValueRule(84548, GetWindowPartIDValue_Case547, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "SSCREWHSCBP")
    End If
    '***End - Rule# 84548********************************************* 
End Function
''' <summary>
''' Always returns "AA-68WDIXB6", whatever the answers are.
''' </summary>
Private Function GetWindowPartIDValue_Case548(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case548 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = String.Empty

    '***Start - Rule# 86954 This Rule sets the Base Part Number "AA-68WDIXB6" Rule Description:   ************** 
    If True Then
        value = "AA-68WDIXB6"
        GetWindowPartIDValue_Case548 = value
        AddHistoryLogEntryStandardValueRule(86954, GetWindowPartIDValue_Case548, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Part, "AA-68WDIXB6")

    End If
    '***End - Rule# 86954********************************************* 
End Function
''' <summary>
''' Hands the number off to one of two helpers depending on whether the series is 21 to 24.
''' </summary>
Private Function GetWindowPartIDValue_Case549(ByVal SourceWindow As AWindow, _
                     ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

    GetWindowPartIDValue_Case549 = String.Empty

    '*** Exposed Variables 
    Dim myWindow As AWindow = SourceWindow
    Dim myWrapping As MIREVELWrapping = Nothing
    Dim myGrilleapp As AGrilleApp = Nothing

    '*** Other Variables
    Dim sqlString As String = String.Empty

    '*** Create a new BOM Rule Object 
    '*** Set the exposed variables in the new bom rule 
    myWrapping = myWindow.ParentWrapping
    myGrilleapp = myWindow.Grilleapp
    Dim oRule As New BOMRule

    oRule.Window = myWindow
    oRule.Wrapping = myWrapping
    oRule.GrilleApp = myGrilleapp

    Dim value As String = String.Empty

    '***Start - Rule# 88688 Rule Description:  **************
    Dim winProps As New WindowInfo_WNPC549(myWindow)
    ' This test and the one below are complements, so exactly one helper runs.
    If winProps.iSeriesID <> 21 AndAlso _
       winProps.iSeriesID <> 22 AndAlso _
       winProps.iSeriesID <> 23 AndAlso _
       winProps.iSeriesID <> 24 Then
        ' The value passed in is still String.Empty, because nothing has been assigned yet.
        GetWindowPartIDValue_Case549 = GetWindowPartIDValue_Case549_R88688(AssemblyID, PartID, GetWindowPartIDValue_Case549, oRule, winProps)
    End If
    '***End - Rule# 88688******************************** 

    '***Start - Rule# 88690 Rule Description:  **************
    If winProps.iSeriesID = 21 OrElse _
       winProps.iSeriesID = 22 OrElse _
       winProps.iSeriesID = 23 OrElse _
       winProps.iSeriesID = 24 Then
        ' The value passed in is String.Empty here too, because the other branch did not run.
        GetWindowPartIDValue_Case549 = GetWindowPartIDValue_Case549_R88690(AssemblyID, PartID, GetWindowPartIDValue_Case549, oRule, winProps)
    End If
    '***End - Rule# 88690******************************** 
End Function

#End Region

#End Region

#End Region

End Class
