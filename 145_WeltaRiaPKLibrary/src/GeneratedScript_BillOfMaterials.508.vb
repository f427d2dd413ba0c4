Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case Wrapper"

    ''' <summary>
    ''' Appends "W" to the incoming part number only for a wood transom frame on a Transom unit. In
    ''' every other case rc comes back unchanged. iPType = 1 is tested first, so AndAlso reads the
    ''' two rule variables only for that type.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case94_R80123(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC94, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sVal As String = String.Empty

        'Send the rule to set the properties and have the actual rule "fired" to determine if there should be no actual addition to the PartID string - rc
        oRule.SetMainProperties(80122, 0, 0, 94, 0, 0)
        'Case 80122

        'Check If
        '=> QV4_Frame_TransomFrameMaterialAnswer = Wood
        '=> QV6_UnitType_OperationVentingAnswer = Transom
        If (((winProps.iPType = 1) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_TransomFrameMaterialAnswer", 1, winProps.QV4_Frame_TransomFrameMaterialAnswer, 0, "Frame", "Transom Frame Material")) = "Wood")) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperationVentingAnswer", 1, winProps.QV6_UnitType_OperationVentingAnswer, 0, "Unit Type", "Operation / Venting")) = "Transom")) Then

            ' Populate the value(s) and/or messages.
            sVal = "W"


            'Concatonate the value returned to the PartID string - rc
            rc = rc & sVal

            'Use the action add or change to send what value should be added
            AddHistoryLogEntryStandardValueRule(80122, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "W")

        End If
        ' When the condition fails, rc is returned as passed and nothing is written to the history
        ' log.
        Return rc

    End Function

    ''' <summary>
    ''' Ignores the incoming rc. The base "AA___WVIC" replaces it and is logged as a Read under rule
    ''' 82555. At most one jamb suffix is then appended, because the four width bands below are
    ''' disjoint and together cover every width.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case94_R82556(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC94, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sVal As String = String.Empty

        ' Always runs. The base has to be set before the jamb steps, since they append to it.
        If True Then

            ' Populate the value(s) and/or messages.
            sVal = "AA___WVIC"


            'Returns the part id value rc to have the action taken
            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(82555, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "AA___WVIC")

        End If

        ' The width bands apply only when the jamb answer is "Other (Jamb Extension Included)". Up
        ' to 8.9375 gives "9", above that to 9.9375 gives "10", above that to 11.9375 gives "11",
        ' and above 11.9375 gives "13". A boundary value goes to the lower band: 9.9375 yields
        ' "AA___WVIC10" and 10.5 yields "AA___WVIC11". AndAlso means the width goes through CDbl
        ' only when the jamb answer matches.
        oRule.SetMainProperties(82557, 0, 0, 94, 0, 0)
        'Case 82557

        'Check If
        '=> QV7_Frame_JambWidthAnswer = Other (Jamb Extension Included)
        '=> QV8_Frame_CustomJambOverallWidthFloatValue <= 8.9375
        If (((CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", 1, winProps.QV7_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", 1, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), 0, "Frame", "Custom Jamb Overall Width"))) <= 8.9375))) Then

            ' Populate the value(s) and/or messages.
            sVal = "9"


            'Concatonate the value returned to the PartID string - rc
            rc = rc & sVal

            'Use the action add or change to send what value should be added
            AddHistoryLogEntryStandardValueRule(82557, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "9")

        End If

        ' The lower bound is strict, so a width of exactly 8.9375 stays in the previous band.
        oRule.SetMainProperties(82558, 0, 0, 94, 0, 0)
        'Case 82558

        'Check If
        '=> QV7_Frame_JambWidthAnswer = Other (Jamb Extension Included)
        '=> QV8_Frame_CustomJambOverallWidthFloatValue > 8.9375
        '=> QV8_Frame_CustomJambOverallWidthFloatValue <= 9.9375
        If ((((CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", 1, winProps.QV7_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", 1, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), 0, "Frame", "Custom Jamb Overall Width"))) > 8.9375)) AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", 1, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), 0, "Frame", "Custom Jamb Overall Width"))) <= 9.9375))) Then

            ' Populate the value(s) and/or messages.
            sVal = "10"


            'Concatonate the value returned to the PartID string - rc
            rc = rc & sVal

            'Use the action add or change to send what value should be added
            AddHistoryLogEntryStandardValueRule(82558, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "10")

        End If

        ' This band uses the same strict lower, inclusive upper pattern as the one above. If one
        ' band edge changes, change its neighbour too, or a width could get two suffixes or none.
        oRule.SetMainProperties(82559, 0, 0, 94, 0, 0)
        'Case 82559

        'Check If
        '=> QV7_Frame_JambWidthAnswer = Other (Jamb Extension Included)
        '=> QV8_Frame_CustomJambOverallWidthFloatValue > 9.9375
        '=> QV8_Frame_CustomJambOverallWidthFloatValue <= 11.9375
        If ((((CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", 1, winProps.QV7_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", 1, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), 0, "Frame", "Custom Jamb Overall Width"))) > 9.9375)) AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", 1, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), 0, "Frame", "Custom Jamb Overall Width"))) <= 11.9375))) Then

            ' Populate the value(s) and/or messages.
            sVal = "11"


            'Concatonate the value returned to the PartID string - rc
            rc = rc & sVal

            'Use the action add or change to send what value should be added
            AddHistoryLogEntryStandardValueRule(82559, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "11")

        End If

        ' There is no "12" band: any width above 11.9375 gets "13".
        oRule.SetMainProperties(82560, 0, 0, 94, 0, 0)
        'Case 82560

        'Check If
        '=> QV7_Frame_JambWidthAnswer = Other (Jamb Extension Included)
        '=> QV8_Frame_CustomJambOverallWidthFloatValue > 11.9375
        If (((CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_JambWidthAnswer", 1, winProps.QV7_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_CustomJambOverallWidthFloatValue", 1, CStr(winProps.QV8_Frame_CustomJambOverallWidthFloatValue), 0, "Frame", "Custom Jamb Overall Width"))) > 11.9375))) Then

            ' Populate the value(s) and/or messages.
            sVal = "13"


            'Concatonate the value returned to the PartID string - rc
            rc = rc & sVal

            'Use the action add or change to send what value should be added
            AddHistoryLogEntryStandardValueRule(82560, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "13")

        End If

        ' With any other jamb answer the result is just "AA___WVIC".
        Return rc

    End Function

    ''' <summary>
    ''' Returns a fixed part number that the window's option answers do not change. It is logged as
    ''' a Read under rule 88179.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case54(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oCurWindow As AWindow = SourceWindow
        Dim oCurWrapping As MIREVELWrapping = Nothing
        Dim oCurGrilleApp As AGrilleApp = Nothing
        ' ParentWrapping and Grilleapp are read from SourceWindow before any check, so
        ' SourceWindow must not be Nothing here or in the other cases built the same way.
        oCurWrapping = oCurWindow.ParentWrapping
        oCurGrilleApp = oCurWindow.Grilleapp


        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oCurWindow
        oRule.Wrapping = oCurWrapping
        oRule.GrilleApp = oCurGrilleApp

        Dim sVal As String = String.Empty
        If True Then
            ' Populate the value(s) and/or messages.
            sVal = "HA___WVTCP"

            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(88179, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "HA___WVTCP")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Also a constant part number. Case57 returns the same value with "-KPR" appended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case56(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oCurWindow As AWindow = SourceWindow
        Dim oCurWrapping As MIREVELWrapping = Nothing
        Dim oCurGrilleApp As AGrilleApp = Nothing
        oCurWrapping = oCurWindow.ParentWrapping
        oCurGrilleApp = oCurWindow.Grilleapp


        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oCurWindow
        oRule.Wrapping = oCurWrapping
        oRule.GrilleApp = oCurGrilleApp

        Dim sVal As String = String.Empty
        If True Then
            ' Populate the value(s) and/or messages.
            sVal = "FLUSH-BOLT-HD"

            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(50881, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "FLUSH-BOLT-HD")
        End If
        Return rc
    End Function

    Private Function GetWindowPartIDValue_Case57(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oCurWindow As AWindow = SourceWindow
        Dim oCurWrapping As MIREVELWrapping = Nothing
        Dim oCurGrilleApp As AGrilleApp = Nothing
        oCurWrapping = oCurWindow.ParentWrapping
        oCurGrilleApp = oCurWindow.Grilleapp


        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oCurWindow
        oRule.Wrapping = oCurWrapping
        oRule.GrilleApp = oCurGrilleApp

        Dim sVal As String = String.Empty
        If True Then
            ' Populate the value(s) and/or messages.
            sVal = "FLUSH-BOLT-HD-KPR"

            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(51502, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "FLUSH-BOLT-HD-KPR")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Constant part number, logged as a Read under rule 51616.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case60(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oCurWindow As AWindow = SourceWindow
        Dim oCurWrapping As MIREVELWrapping = Nothing
        Dim oCurGrilleApp As AGrilleApp = Nothing
        oCurWrapping = oCurWindow.ParentWrapping
        oCurGrilleApp = oCurWindow.Grilleapp


        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oCurWindow
        oRule.Wrapping = oCurWrapping
        oRule.GrilleApp = oCurGrilleApp

        Dim sVal As String = String.Empty
        If True Then
            ' Populate the value(s) and/or messages.
            sVal = "HH___WVSTT"

            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(51616, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "HH___WVSTT")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds "HH___", then an optional sill finish code, then "STS". The three finish checks
    ''' compare one answer with three different literals, so at most one code is added, and any
    ''' other finish adds none. Champagne Anodized gives "HH___CASTS", Mill Finish gives
    ''' "HH___MPSTS" and any other finish gives "HH___STS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case61(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oCurWindow As AWindow = SourceWindow
        Dim oCurWrapping As MIREVELWrapping = Nothing
        Dim oCurGrilleApp As AGrilleApp = Nothing
        oCurWrapping = oCurWindow.ParentWrapping
        oCurGrilleApp = oCurWindow.Grilleapp


        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oCurWindow
        oRule.Wrapping = oCurWrapping
        oRule.GrilleApp = oCurGrilleApp

        Dim sVal As String = String.Empty
        Dim winProps As WindowInfo_WNPC61 = New WindowInfo_WNPC61(oCurWindow)
        If True Then
            ' Populate the value(s) and/or messages.
            sVal = "HH___"

            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(51602, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "HH___")
        End If

        ' The answer is compared as text against each literal. A finish whose stored text differs
        ' from the literal falls through and adds no code.
        oRule.SetMainProperties(51603, 0, 0, 61, 0, 0)
        'Case 51603
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", 1, winProps.QV2_Frame_SillFinishAnswer, 0, "Frame", "Sill Finish")) = "Clear Annodized") Then
            ' Populate the value(s) and/or messages.
            sVal = "AN"

            rc &= sVal
            AddHistoryLogEntryStandardValueRule(51603, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "AN")
        End If

        oRule.SetMainProperties(51604, 0, 0, 61, 0, 0)
        'Case 51604
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", 1, winProps.QV2_Frame_SillFinishAnswer, 0, "Frame", "Sill Finish")) = "Champagne Anodized") Then
            ' Populate the value(s) and/or messages.
            sVal = "CA"

            rc &= sVal
            AddHistoryLogEntryStandardValueRule(51604, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "CA")
        End If

        oRule.SetMainProperties(51605, 0, 0, 61, 0, 0)
        'Case 51605
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillFinishAnswer", 1, winProps.QV2_Frame_SillFinishAnswer, 0, "Frame", "Sill Finish")) = "Mill Finish") Then
            ' Populate the value(s) and/or messages.
            sVal = "MP"

            rc &= sVal
            AddHistoryLogEntryStandardValueRule(51605, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "MP")
        End If

        'Case 51606
        If True Then
            ' Populate the value(s) and/or messages.
            sVal = "STS"

            ' Always appended last, after any finish code. No rule variable is read in this step,
            ' so no SetMainProperties call comes before it.
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(51606, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "STS")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Constant part number, logged as a Read under rule 51618.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case65(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oCurWindow As AWindow = SourceWindow
        Dim oCurWrapping As MIREVELWrapping = Nothing
        Dim oCurGrilleApp As AGrilleApp = Nothing
        oCurWrapping = oCurWindow.ParentWrapping
        oCurGrilleApp = oCurWindow.Grilleapp


        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oCurWindow
        oRule.Wrapping = oCurWrapping
        oRule.GrilleApp = oCurGrilleApp

        Dim sVal As String = String.Empty
        If True Then
            ' Populate the value(s) and/or messages.
            sVal = "HV___WVSTJ"

            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(51618, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "HV___WVSTJ")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Dispatches on series: 1 goes to R85007, 18 goes to R85013 and anything else goes to R84989.
    ''' The three conditions exclude each other, so exactly one helper runs, and it receives an
    ''' empty rc.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case48(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim oCurWindow As AWindow = SourceWindow
        Dim oCurWrapping As MIREVELWrapping = Nothing
        Dim oCurGrilleApp As AGrilleApp = Nothing
        oCurWrapping = oCurWindow.ParentWrapping
        oCurGrilleApp = oCurWindow.Grilleapp


        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oCurWindow
        oRule.Wrapping = oCurWrapping
        oRule.GrilleApp = oCurGrilleApp


        Dim winProps As WindowInfo_WNPC48 = New WindowInfo_WNPC48(oCurWindow)


        '=> Series <> 1
        '=> Series <> 18
        If ((Not (winProps.iSeriesID = 1)) AndAlso (Not (winProps.iSeriesID = 18))) Then
            rc = GetWindowPartIDValue_Case48_R84989(AssemblyID, PartID, rc, oRule, winProps)
        End If

        '=> Series = 1
        If (winProps.iSeriesID = 1) Then
            rc = GetWindowPartIDValue_Case48_R85007(AssemblyID, PartID, rc, oRule, winProps)
        End If

        '=> Series = 18
        If (winProps.iSeriesID = 18) Then
            rc = GetWindowPartIDValue_Case48_R85013(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Starts from "RH__" and may replace it with "BH__" for some Series 24 colors. It then hands
    ''' the prefix to at most one paint helper and always ends with "#BSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case48_R84989(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC48) As String

        Dim sVal As String = String.Empty

        If True Then

            ' Populate the value(s) and/or messages.
            sVal = "RH__"


            'Returns the part id value rc to have the action taken
            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(84991, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "RH__")

        End If

        ' "BH__" replaces "RH__" rather than appending to it. It applies for Series 24 with a
        ' Black or Commercial Brown base color regardless of paint. With a White base color it
        ' applies only when the paint answer is none of Exterior, Yes (Exterior and Interior Same)
        ' or Yes (Exterior and Interior Different).
        oRule.SetMainProperties(89959, 0, 0, 48, 0, 0)
        'Case 89959

        'Check If
        'Check If Begin Group
        '=> Series = 24
        '=> QV2_BaseColor_ExteriorAluminumBaseColorAnswer = White (K-1285)
        '=> QV4_ColorFinish_PaintAnswer <> Exterior
        '=> QV4_ColorFinish_PaintAnswer <> Yes (Exterior and Interior Same)
        '=> QV4_ColorFinish_PaintAnswer <> Yes (Exterior and Interior Different)
        'Check If End Group
        '=> Series = 24 and QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Black (K-90421)
        '=> Series = 24 and QV2_BaseColor_ExteriorAluminumBaseColorAnswer = Commercial Brown (K-7390)
        If (((((winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) <> "Exterior")) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)")) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)")) OrElse ((winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)")) OrElse ((winProps.iSeriesID = 24) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", 1, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, 0, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")) Then

            ' Populate the value(s) and/or messages.
            sVal = "BH__"


            'Returns the part id value rc to have the action taken
            rc = sVal

            'Send information to the PartIDHistoryLog table to record what action was taken to build the part id
            AddHistoryLogEntryStandardValueRule(89959, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Read, BomHistoryTargets.PartID, "BH__")

        End If

        ' This step has to follow the "BH__" override so the paint helpers see the final prefix.
        ' Paint No or Interior goes to R84993, and the Exterior and Yes answers go to R85000. The
        ' two sets are disjoint, so at most one helper runs, and any other paint answer skips
        ' both.
        oRule.SetMainProperties(84993, 0, 0, 0, 0, 0)
        'Case 84993

        'Check If
        '=> QV4_ColorFinish_PaintAnswer = No
        '=> QV4_ColorFinish_PaintAnswer = Interior
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) = "Interior")) Then
            rc = GetWindowPartIDValue_Case48_R84993(AssemblyID, PartID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(85000, 0, 0, 0, 0, 0)
        'Case 85000

        'Check If
        '=> QV4_ColorFinish_PaintAnswer = Exterior
        '=> QV4_ColorFinish_PaintAnswer = Yes (Exterior and Interior Same)
        '=> QV4_ColorFinish_PaintAnswer = Yes (Exterior and Interior Different)
        If (((CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", 1, winProps.QV4_ColorFinish_PaintAnswer, 0, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")) Then
            ' R85000 receives whatever prefix the steps above left in rc and returns the value the
            ' final suffix is added to.
            rc = GetWindowPartIDValue_Case48_R85000(AssemblyID, PartID, rc, oRule, winProps)
        End If

        '=> True
        If True Then

            ' Populate the value(s) and/or messages.
            sVal = "#BSC"


            'Concatonate the value returned to the PartID string - rc
            rc = rc & sVal

            'Use the action add or change to send what value should be added
            AddHistoryLogEntryStandardValueRule(85003, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "#BSC")

        End If

        ' "#BSC" is appended after both paint helpers, so it is always the final suffix. A Series
        ' 24 unit with a Black base color and a paint answer outside both sets returns "BH__#BSC".
        Return rc

    End Function


#End Region

End Class
