' Builds window part ID strings for bill-of-materials rule cases 606 through 609 by testing a
' window's questionnaire answers and appending short code fragments. Each step first points the
' shared BOMRule at its own rule id with SetMainProperties, then reads answers through
' CSRuleVariableValue with that rule. After each fragment is added, the rule id, the string built
' so far and the fragment are logged. The case 606 helpers take a partly built string rc and
' return it extended, and R85371 picks R85372 or R85376 from the Paint answer. Cases 607, 608 and
' 609 start from an empty string, bind a new BOMRule to the source window and return the finished
' ID.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Windows Rules "

#Region "   Window Part ID Rule Cases "

    ''' <summary>
    '''   Rule Case 606 for WNP: Custom Ganging Installation Components
    ''' </summary>
    Private Function GetWindowPartIDValue_Case606_R85367(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                                         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
        ' Holds the fragment chosen by a matching rule; it is only used to extend rc and for
        ' logging.
        Dim sAtt As String = String.Empty

        ' Each test sets oRule to its own rule id and case 606 before reading answers through that
        ' same oRule, so a test must stay below its SetMainProperties call.
        oRule.SetMainProperties(85366, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
            ' Brown applies when either the paint color or the exterior color answer is A-19
            ' commercial brown.
            sAtt = "BR"

            rc &= sAtt
            ' Logs rule 85366 with rc as it stands after the append, which already includes
            ' whatever prefix the caller passed in.
            AddHistoryLogEntryStandardValueRule(85366, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BR")
        End If

        ' Black is tested on its own rather than as an Else, so one field brown and the other
        ' black appends both, giving "BRBK" after the caller's prefix.
        oRule.SetMainProperties(85368, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
            sAtt = "BK"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85368, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BK")
        End If

        ' This condition is exactly the complement of the two above, so WH never combines with BR
        ' or BK. Example: slate in both fields appends only "WH".
        oRule.SetMainProperties(85369, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" Then
            sAtt = "WH"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85369, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "WH")
        End If

        ' rc is passed ByVal, so callers see the appended fragments only through this return
        ' value.
        Return rc
    End Function

    ''' <summary>
    '''   Rule Case 606 for WNP: Custom Ganging Installation Components
    ''' </summary>
    Private Function GetWindowPartIDValue_Case606_R85371(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                                         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
        'Ganging Installation Pieces
        oRule.SetMainProperties(85372, 0, 0, 0, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Exterior" Then
            ' Paint answers "No" and "Exterior" go to R85372, which chooses the color from the
            ' interior aluminum base color answer.
            rc = GetWindowPartIDValue_Case606_R85372(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' This answer set does not overlap the one above, so at most one helper runs; an answer
        ' outside all five values returns rc unchanged.
        oRule.SetMainProperties(85376, 0, 0, 0, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            ' The painted-interior answers go to R85376, which reads paint color and interior
            ' color instead.
            rc = GetWindowPartIDValue_Case606_R85376(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' rc now holds the caller's prefix plus the fragments from whichever helper ran.
        Return rc
    End Function

    ''' <summary>
    '''   Rule Case 606 for WNP: Custom Ganging Installation Components
    ''' </summary>
    Private Function GetWindowPartIDValue_Case606_R85372(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                                         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
        Dim sAtt As String = String.Empty

        ' All three tests here read one answer, and their conditions are mutually exclusive and
        ' cover every value, so brown and black cannot both be appended.
        oRule.SetMainProperties(85370, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV11_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.COLOR_FINISH, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            sAtt = "BR"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85370, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BR")
        End If

        ' The comparison uses the whole label text, including the code in parentheses, so any
        ' other wording falls through to WH.
        oRule.SetMainProperties(85373, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV11_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.COLOR_FINISH, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" Then
            sAtt = "BK"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85373, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BK")
        End If

        ' Example: an answer of "White (K-1285)" fails both tests above and appends "WH".
        oRule.SetMainProperties(85374, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV11_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.COLOR_FINISH, "Base Color", "Interior Aluminum Base Color")) <> "Commercial Brown (K-7390)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV11_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.COLOR_FINISH, "Base Color", "Interior Aluminum Base Color")) <> "Black (K-90421)" Then
            sAtt = "WH"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85374, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "WH")
        End If

        Return rc
    End Function

    ''' <summary>
    '''   Rule Case 606 for WNP: Custom Ganging Installation Components
    ''' </summary>
    Private Function GetWindowPartIDValue_Case606_R85376(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                                         ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC606) As String
        Dim sAtt As String = String.Empty

        ' Same pattern as R85367, but pairs the paint color with the interior color answer: brown
        ' if either field is A-19 commercial brown.
        oRule.SetMainProperties(85375, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_ColorFinish_InteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV12_ColorFinish_InteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown" Then
            sAtt = "BR"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85375, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BR")
        End If

        ' Black is again tested separately from brown, so one field brown and the other black
        ' appends "BRBK".
        oRule.SetMainProperties(85377, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_ColorFinish_InteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV12_ColorFinish_InteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Interior Color")) = "A-23 gentek black" Then
            sAtt = "BK"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85377, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BK")
        End If

        ' Fires only when neither field is brown or black, so WH never combines with BR or BK.
        oRule.SetMainProperties(85378, 0, 0, 606, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.TINT, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_ColorFinish_InteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV12_ColorFinish_InteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_ColorFinish_InteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV12_ColorFinish_InteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Interior Color")) <> "A-23 gentek black" Then
            sAtt = "WH"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(85378, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "WH")
        End If

        Return rc
    End Function

    ''' <summary>
    '''   Rule Case 607 for WNPC: Series 18 Widebar HB
    ''' </summary>
    Private Function GetWindowPartIDValue_Case607(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' rc starts empty and is assigned rather than appended to, so a window outside series 18
        ' gets an empty part ID.
        Dim rc As String = String.Empty
        Dim sAtt As String
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp

        ' The window, its parent wrapping and its grille app are attached to a new BOMRule, the
        ' same setup used by cases 608 and 609.
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' The case 607 property set is built from the window, and only its series id is read here.
        Dim winProps As New WindowInfo_WNPC607(oWindow)

        ' The decision rests on the series id alone, with no rule variable read.
        If winProps.iSeriesID = 18 Then
            sAtt = "LSCREWHBP"

            rc = sAtt
            ' Logged with SET_VALUE_RULE, which matches the assignment above that replaces rc; the
            ' appending steps in this file log STANDARD_VALUE_RULE.
            AddHistoryLogEntryStandardValueRule(85647, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SET_VALUE_RULE, BomHistoryTargets.PART, "LSCREWHBP")
        End If

        Return rc
    End Function

    ''' <summary>
    '''   Rule Case 608 for WNPC: All Series Roller Latch
    ''' </summary>
    Private Function GetWindowPartIDValue_Case608(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' The If True block below always runs, so every window gets "ROLLERLATCH" whatever its
        ' answers are.
        Dim rc As String = String.Empty
        Dim sAtt As String
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        If True Then
            sAtt = "ROLLERLATCH"

            rc = sAtt
            ' Logged as rule 86978 with the full ID, which here is just the fragment.
            AddHistoryLogEntryStandardValueRule(86978, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SET_VALUE_RULE, BomHistoryTargets.PART, "ROLLERLATCH")
        End If

        Return rc
    End Function

    ''' <summary>
    '''   Rule Case 609 for WNPC
    ''' </summary>
    Private Function GetWindowPartIDValue_Case609(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' The ID is built from a prefix, a color part, a fixed "CHC" part and an optional "-2"
        ' suffix, appended in that order, so the order of the blocks below is the order of the
        ' characters.
        Dim rc As String = String.Empty
        Dim sAtt As String
        Dim sLookupValue As String = ""
        Dim oRule As BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' Answers are read from this case 609 property set, which also supplies the series id
        ' tested at the end.
        Dim winProps As New WindowInfo_WNPC609(oWindow)

        ' This always runs and assigns rather than appends, so every result starts with "BV__".
        If True Then
            sAtt = "BV__"

            rc = sAtt
            AddHistoryLogEntryStandardValueRule(88001, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SET_VALUE_RULE, BomHistoryTargets.PART, "BV__")
        End If

        ' Any paint answer other than "Exterior" takes its color code from a lookup table; the
        ' four tests below require "Exterior", so the lookup and those tests never both append.
        oRule.SetMainProperties(88002, 0, 0, 609, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) <> "Exterior" Then
            ' Points oRule at lookup settings 413 and 501 before the key is read; the "501" passed
            ' to LookupAttribute below matches the second argument here.
            oRule.SetLookupProperties(413, 501, "Slider Wide Sash Aluminum Color Codes")

            ' The lookup key is the exterior aluminum base color answer, read with the lookup
            ' settings just applied.
            sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BASE_COLOR, "Base Color", "Exterior Aluminum Base Color"))
            ' DirectCast needs this object to be a VSAPKLibrary at run time, or it throws
            ' InvalidCastException; the returned attribute is appended as is.
            sAtt = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "501")

            rc &= sAtt
            ' The lookup step logs the table name in place of the fragment.
            AddHistoryLogEntryLookupTableRule(88002, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "Slider Wide Sash Aluminum Color Codes")
        End If

        ' When the paint answer is Exterior, these four tests exclude each other and cover every
        ' exterior color: VW for anything other than brown, black and slate, otherwise BK, BR or
        ' SL.
        oRule.SetMainProperties(88003, 0, 0, 609, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate" Then
            sAtt = "VW"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(88003, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "VW")
        End If

        ' Example: paint "Exterior" with exterior color "A-23 gentek black" appends "BK", giving
        ' "BV__BK" so far.
        oRule.SetMainProperties(88004, 0, 0, 609, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
            sAtt = "BK"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(88004, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BK")
        End If

        oRule.SetMainProperties(88005, 0, 0, 609, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
            sAtt = "BR"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(88005, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "BR")
        End If

        ' Slate has its own code only in this case; in the case 606 helpers a slate answer falls
        ' through to WH.
        oRule.SetMainProperties(88006, 0, 0, 609, 0, 0)
        'query
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.TINT, winProps.QV5_ColorFinish_ExteriorColorAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" Then
            sAtt = "SL"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(88006, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "SL")
        End If

        ' Appended every time after the color part, so "CHC" always sits between the color code
        ' and the optional suffix.
        If True Then
            sAtt = "CHC"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(88007, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "CHC")
        End If

        ' AndAlso binds tighter than OrElse, so this is three alternatives, each needing series
        ' 24: base color Black, base color Commercial Brown, or base color White with a paint
        ' answer that is not Exterior or either Yes answer. The paint checks apply only to White.
        oRule.SetMainProperties(89966, 0, 0, 609, 0, 0)
        'query
        If winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.COLOR_FINISH, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.COLOR_FINISH, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.TINT, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.COLOR_FINISH, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) <> "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.TINT, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.COLOR_FINISH, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)" Then
            ' Example: series 24, paint "Exterior", exterior color "A-33 gentek slate" and base
            ' color "Black (K-90421)" give "BV__SLCHC-2"; with "White (K-1285)" instead, the paint
            ' answer blocks the suffix and the result is "BV__SLCHC".
            sAtt = "-2"

            rc &= sAtt
            AddHistoryLogEntryStandardValueRule(89966, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.STANDARD_VALUE_RULE, BomHistoryTargets.PART, "-2")
        End If

        ' Outside series 24 the returned ID always ends in "CHC".
        Return rc
    End Function

#End Region

#End Region

End Class
