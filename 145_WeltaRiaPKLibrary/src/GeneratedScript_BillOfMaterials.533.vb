' Works out, for one window, assembly and part, the value of a bill-of-materials part, with one
' private function per case number. Each function starts from an empty string and applies its
' rules in order. A later rule that fires replaces the value written by an earlier one. A rule may
' also divide or multiply the current value as a Single. Each applied rule writes a history entry
' through the inherited AddHistoryLogEntry helpers, and the function returns whatever string is
' left, which is empty when no rule fired. Custom values and conditions go through CustomBOMValue
' and CustomCondition, using attributes built from the source window and assembly ID.
Imports System.Guid
Imports System.Math

Imports ZALDETIA.Components.Layout
Imports ZALDETIA.DataElements.Entities
Imports ZALDETIA.Language
Imports WeltaRia
Imports ZALDETIA.Services.DataElements
Imports ZALDETIA.Services.Configuration
Imports ZALDETIA.Services.DataAccess.ParadigmDataContext
Imports ZALDETIA.Rules
Imports ZALDETIA.Services

Imports PKLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Sets the part to a custom routine's result, then divides it by 12, then multiplies it by 2,
    ''' with each step reading the string the previous step left. For example, a custom value of
    ''' "30" gives 30 / 12 = 2.5 and then 2.5 * 2 = 5, which comes back as the text SingleToString
    ''' makes of 5.
    ''' </summary>
    Private Function GetWindowPartValue_Case422(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' Running result that every rule reads and overwrites, and the value finally returned. It
        ' stays empty only if nothing assigns it.
        Dim sPartValue As String = String.Empty

        Dim sCurrentValue As String = String.Empty
        Dim sWorkingValue As String = String.Empty
        Dim sNewValue As String = String.Empty

        ' Single scratch values that are passed to FormatAsSingle and then used in the arithmetic,
        ' so results carry Single precision rather than Double.
        Dim dCurrentValue As Single = 0.0
        Dim dWorkingValue As Single = 0.0

        ' SourceWindow is dereferenced right away for ParentWrapping and Grilleapp, so a null
        ' window fails here, before any rule runs.
        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        ' Rule context holding the window, its wrapping and its grille app. Methods that evaluate
        ' question answers hand this object to CSRuleVariableValue.
        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sCustomValue As String = String.Empty

        ' get the current value
        dCurrentValue = 0.0

        ' validating for substitution parameters
        dWorkingValue = 0.0
        ' Built once from the source window and assembly ID and shared by every custom call in
        ' this method.
        Dim rulebomLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Case 88237
        ' CUSTOM
        ' Get Current Ainst
        If True Then
            ' Whatever the custom routine returns, including an empty or non-numeric string,
            ' becomes the part value as is, with no parsing.
            sCustomValue = CustomBOMValue("GETCURRENTAINST632", _
                                              New CustomBOMValueParam( _
                                                rulebomLookupRoutineAttributes _
                                                ))
            ' validating against substitution parameters
            sPartValue = sCustomValue
            ' Logged as a Descend on the part, with the custom routine's name as the source. Like
            ' every history call in this file, it passes -1 in the two slots beside AssemblyID and
            ' PartID.
            AddHistoryLogEntryCustomFunctionRule(88237, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "GETCURRENTAINST632")
            ' Case 88239
            ' STDVALUE: / "12"
            sNewValue = "12"
            ' The division happens only when the current value parses as a Single. If it fails to
            ' parse and is empty, a formatted error replaces it. If it fails to parse and is
            ' non-empty, it passes through untouched.
            If FormatAsSingle(sPartValue, dCurrentValue) Then
                If FormatAsSingle(sNewValue, dWorkingValue) Then
                    ' The divisor is the constant 12, so it is never zero here. A value of "6"
                    ' becomes 0.5.
                    dCurrentValue /= dWorkingValue
                    sPartValue = SingleToString(dCurrentValue)
                Else
                    sPartValue = sNewValue
                End If
            ElseIf sPartValue.Length = 0 Then
                ' m_sError is filled with the rule number and the verb, so an empty custom result
                ' turns into an error text naming rule 88239.
                sPartValue = String.Format(m_sError, "88239", "divide by")
            End If
            ' The history entry is written whether or not the arithmetic ran, and it records the
            ' value as it stands after this step.
            AddHistoryLogEntryStandardValueRule(88239, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.Part, "12")
            ' Case 88240
            ' STDVALUE: * "2"
            sNewValue = "2"
            ' Reads the output of the division step. If that step left an error or other
            ' non-numeric text, the multiplication is skipped and that text reaches the caller.
            If FormatAsSingle(sPartValue, dCurrentValue) Then
                If FormatAsSingle(sNewValue, dWorkingValue) Then
                    ' Continuing the example, 2.5 * 2 gives 5.
                    dCurrentValue *= dWorkingValue
                    sPartValue = SingleToString(dCurrentValue)
                Else
                    sPartValue = sNewValue
                End If
            ElseIf sPartValue.Length = 0 Then
                sPartValue = String.Format(m_sError, "88240", "multiply by")
            End If
            ' Logged as Multiply with operand "2", after the DivideBy entry, so the history shows
            ' the steps in the order they ran.
            AddHistoryLogEntryStandardValueRule(88240, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.Part, "2")
        End If ' '  original marker start rule 88237

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for series 1 or 18. It returns "2" for series 18 when the Luma Frame Vintage
    ''' answer is "Insulbar Frame" or "Unanswered". It returns an empty string for any other series.
    ''' </summary>
    Private Function GetWindowPartValue_Case414(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Associated Objects
        Dim win = New WindowInfo_WNPV414(oWindow)

        ' Case 67666
        ' STDVALUE: = "1"
        bCondition = (win.iSeriesID = 1)
        ' Two equality tests chained through Not bCondition act as an OR: series 1 or series 18.
        If Not bCondition Then
            bCondition = (win.iSeriesID = 18)
        End If
        ' For series 1 this is the final value, because the later rule requires series 18.
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(67666, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67666
        '             # .Set Properties("Part Position", 0, 0, 414, 0, 0)
        NCS_WopBomRuleClass.SetMainProperties(81989, 0, 0, 414, 0, 0)

        ' Case 81989
        ' STDVALUE: = "2"
        ' IF (Window.AdjustedSeriesID = 18 And _
        bCondition = ((win.iSeriesID = 18) AndAlso (CSRuleVariableValue(NCS_WopBomRuleClass, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", 1, win.QV2_Frame_LumaFrameVintageAnswer, 0, "Frame", "Luma Frame Vintage")) = "Insulbar Frame"))
        ' AndAlso means the answer lookup through CSRuleVariableValue runs only for series 18. The
        ' first test already compared it with "Insulbar Frame", so this check differs from it only
        ' in accepting "Unanswered".
        If Not bCondition Then
            ' Window.AdjustedSeriesID = 18
            '  or Window.QV2_Frame_LumaFrameVintageAnswer = "Unanswered") 
            bCondition = ((win.iSeriesID = 18) AndAlso (CSRuleVariableValue(NCS_WopBomRuleClass, New RuleVariable("QV2_Frame_LumaFrameVintageAnswer", 1, win.QV2_Frame_LumaFrameVintageAnswer, 0, "Frame", "Luma Frame Vintage")) = "Unanswered"))
        End If
        ' Firing here overwrites the "1" from rule 67666. For example, series 18 with "Unanswered"
        ' gives "2", while series 18 with any other answer keeps "1".
        If bCondition Then
            sNewValue = "2"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(81989, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "2")
        End If ' '  original marker start rule 81989

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, because the condition is the constant True and the rule always
    ''' fires.
    ''' </summary>
    Private Function GetWindowPartValue_Case411(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67250
        ' STDVALUE: = "1"
        bCondition = True
        ' The history entry is always written once per call, since the condition cannot be false.
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(67250, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67250

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns a custom value for two kinds of window. The first is a window whose base product
    ''' type text contains "Sliding". The second is a non-sliding window for which custom condition
    ''' AcI873CMTO is true. Every other window gets an empty string.
    ''' </summary>
    Private Function GetWindowPartValue_Case415(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sCustomValue As String = String.Empty
        Dim bCondition As Boolean

        ' Associated Objects
        Dim win = New WindowInfo_WNPV415(oWindow)

        ' validating for substitution parameters
        Dim rulebomLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Case 67333
        ' CUSTOM
        ' Get Current Ainst
        ' IF ( Window.BasePType.ProductUsageType CONTAINS "Sliding")
        bCondition = (Not String.IsNullOrEmpty(win.sBasePType)) AndAlso (win.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' A null or empty sBasePType counts as not sliding. The match ignores case and can sit
        ' anywhere in the text, so "Horizontal SLIDING" qualifies.
        If bCondition Then
            ' Both rules in this method call the same routine, GETCURRENTAINST771, and differ only
            ' in when they run.
            sCustomValue = CustomBOMValue("GETCURRENTAINST771", _
                                              New CustomBOMValueParam( _
                                                rulebomLookupRoutineAttributes _
                                                ))
            ' validating against substitution parameters
            sPartValue = sCustomValue
            AddHistoryLogEntryCustomFunctionRule(67333, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "GETCURRENTAINST771")
        End If ' '  original marker start rule 67333

        ' Case 70358
        ' CUSTOM
        ' Get Current Ainst
        bCondition = (Not ((Not String.IsNullOrEmpty(win.sBasePType)) AndAlso (win.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)))
        ' The exact negation of the sliding test above, so at most one of the two rules fires in a
        ' call.
        If bCondition Then
            ' Lazily evaluates the custom condition once and caches it on the wrapper. Because the
            ' wrapper is created fresh in this method, the cache lasts only for this call.
            If win.CFNotSet_AcI873CMTO Then
                win.CF_AcI873CMTO = CustomCondition("AcI873CMTO", _
                                                    New CustomBOMValueConditionParam( _
                                                       rulebomLookupRoutineAttributes))
                ' Clearing the flag after storing the result keeps later reads in this call from
                ' running CustomCondition again.
                win.CFNotSet_AcI873CMTO = False
            End If
            ' For non-sliding windows the outcome now rests only on the custom condition. Sliding
            ' windows never reach the custom condition, because the If above skips it.
            bCondition = win.CF_AcI873CMTO
        End If
        If bCondition Then
            sCustomValue = CustomBOMValue("GETCURRENTAINST771", _
                                              New CustomBOMValueParam( _
                                                rulebomLookupRoutineAttributes _
                                                ))
            ' validating against substitution parameters
            sPartValue = sCustomValue
            ' Logged under rule 70358, so the history shows which of the two paths produced the
            ' value.
            AddHistoryLogEntryCustomFunctionRule(70358, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "GETCURRENTAINST771")
        End If ' '  original marker start rule 70358

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window. The window's wrapping and grille app are still read, so a null
    ''' window throws.
    ''' </summary>
    Private Function GetWindowPartValue_Case416(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67417
        ' STDVALUE: = "1"
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            ' Logged as a Descend standard value rule with the literal "1" as its operand.
            AddHistoryLogEntryStandardValueRule(67417, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67417

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" unconditionally, under rule 67461.
    ''' </summary>
    Private Function GetWindowPartValue_Case417(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67461
        ' STDVALUE: = "1"
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            ' Always runs, because the condition above is the constant True.
            AddHistoryLogEntryStandardValueRule(67461, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67461

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Starts from the grills total length that a custom routine returns. It divides that by 96
    ''' when the grille application's iGAI is 6 or 7, and by 12 otherwise.
    ''' </summary>
    Private Function GetWindowPartValue_Case418(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim sCurrentValue As String = String.Empty
        Dim sWorkingValue As String = String.Empty
        Dim sNewValue As String = String.Empty

        Dim dCurrentValue As Single = 0.0
        Dim dWorkingValue As Single = 0.0

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sCustomValue As String = String.Empty
        Dim bCondition As Boolean

        ' Associated Objects
        Dim grilleapp = New GrilleAppInfo_WNPV418(oGrilleApp)

        ' get the current value
        dCurrentValue = 0.0

        ' validating for substitution parameters
        dWorkingValue = 0.0
        ' The attributes come from the window and assembly, even though the divisor depends on the
        ' grille app.
        Dim rulebomLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Case 67643
        ' CUSTOM
        ' Get Grills Total Length
        If True Then
            ' The raw total length becomes the part value before any division.
            sCustomValue = CustomBOMValue("GetGrillsTotalLength", _
                                              New CustomBOMValueParam( _
                                                rulebomLookupRoutineAttributes _
                                                ))
            ' validating against substitution parameters
            sPartValue = sCustomValue
            AddHistoryLogEntryCustomFunctionRule(67643, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "GetGrillsTotalLength")
            ' Case 86984
            ' STDVALUE: / 12
            bCondition = ((grilleapp.iGAI <> 6) _
                        AndAlso (grilleapp.iGAI <> 7))
            ' True for every iGAI except 6 and 7, so it is the exact opposite of the condition at
            ' rule 70557.
            If bCondition Then
                sNewValue = "12"
                ' Same parse guard as in the other arithmetic steps. For example, "48" becomes 48
                ' / 12 = 4, and an empty length becomes an error text naming rule 86984.
                If FormatAsSingle(sPartValue, dCurrentValue) Then
                    If FormatAsSingle(sNewValue, dWorkingValue) Then
                        dCurrentValue /= dWorkingValue
                        sPartValue = SingleToString(dCurrentValue)
                    Else
                        sPartValue = sNewValue
                    End If
                ElseIf sPartValue.Length = 0 Then
                    sPartValue = String.Format(m_sError, "86984", "divide by")
                End If
                ' Written only when this branch runs, so each call leaves exactly one division
                ' entry in the history.
                AddHistoryLogEntryStandardValueRule(86984, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.Part, "12")
            End If ' '  original marker start rule 86984
            ' Case 70557
            ' STDVALUE: / 96
            bCondition = (grilleapp.iGAI = 6) _
                        OrElse (grilleapp.iGAI = 7)
            ' Since this test is the complement of the one above, exactly one of the two divisions
            ' applies to a given grille app.
            If bCondition Then
                sNewValue = "96"
                ' For example, a total of "192" with iGAI 7 gives 192 / 96 = 2.
                If FormatAsSingle(sPartValue, dCurrentValue) Then
                    If FormatAsSingle(sNewValue, dWorkingValue) Then
                        dCurrentValue /= dWorkingValue
                        sPartValue = SingleToString(dCurrentValue)
                    Else
                        sPartValue = sNewValue
                    End If
                ElseIf sPartValue.Length = 0 Then
                    ' Error text for an empty custom result on the 6 or 7 path, naming rule 70557.
                    sPartValue = String.Format(m_sError, "70557", "divide by")
                End If
                AddHistoryLogEntryStandardValueRule(70557, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.Part, "96")
            End If ' '  original marker start rule 70557
        End If ' '  original marker start rule 67643

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns the result of custom routine GETCURRENTAINST756 for every window, with no arithmetic
    ''' or condition around it.
    ''' </summary>
    Private Function GetWindowPartValue_Case404(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sCustomValue As String = String.Empty
        Dim bCondition As Boolean

        ' validating for substitution parameters
        Dim rulebomLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Case 67028
        ' CUSTOM
        ' Get Current Ainst
        If True Then
            ' The routine's string is returned as it is, so an empty result from it makes the
            ' method return an empty string.
            sCustomValue = CustomBOMValue("GETCURRENTAINST756", _
                                              New CustomBOMValueParam( _
                                                rulebomLookupRoutineAttributes _
                                                ))
            ' validating against substitution parameters
            sPartValue = sCustomValue
            AddHistoryLogEntryCustomFunctionRule(67028, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "GETCURRENTAINST756")
        End If ' '  original marker start rule 67028

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 67212.
    ''' </summary>
    Private Function GetWindowPartValue_Case407(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67212
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        ' The condition is the literal True, so this branch cannot be skipped.
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(67212, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67212

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 67213.
    ''' </summary>
    Private Function GetWindowPartValue_Case406(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67213
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            ' This entry, with rule 67213, is the only record this method leaves.
            AddHistoryLogEntryStandardValueRule(67213, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67213

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 67222.
    ''' </summary>
    Private Function GetWindowPartValue_Case405(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67222
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        ' Always taken, so this method can never return an empty string.
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(67222, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67222

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 67243.
    ''' </summary>
    Private Function GetWindowPartValue_Case408(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67243
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(67243, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67243

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 67249.
    ''' </summary>
    Private Function GetWindowPartValue_Case412(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 67249
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            ' Logs once per call with the value "1".
            AddHistoryLogEntryStandardValueRule(67249, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 67249

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "3" for every window, under rule 66563, which differs from the nearby cases that
    ''' return "1".
    ''' </summary>
    Private Function GetWindowPartValue_Case397(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 66563
        ' STDVALUE: = "3"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "3"
            sPartValue = sNewValue
            ' The operand string logged matches the value assigned, "3".
            AddHistoryLogEntryStandardValueRule(66563, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "3")
        End If ' '  original marker start rule 66563

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 66615.
    ''' </summary>
    Private Function GetWindowPartValue_Case399(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 66615
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(66615, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 66615

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 66616.
    ''' </summary>
    Private Function GetWindowPartValue_Case398(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 66616
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(66616, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 66616

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 66621.
    ''' </summary>
    Private Function GetWindowPartValue_Case400(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 66621
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(66621, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 66621

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "3" for every window, under rule 66624.
    ''' </summary>
    Private Function GetWindowPartValue_Case401(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 66624
        ' STDVALUE: = "3"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "3"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(66624, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "3")
        End If ' '  original marker start rule 66624

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "4" for every window, under rule 66886.
    ''' </summary>
    Private Function GetWindowPartValue_Case402(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 66886
        ' STDVALUE: = "4"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "4"
            sPartValue = sNewValue
            ' Logged with the literal "4" as its operand.
            AddHistoryLogEntryStandardValueRule(66886, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "4")
        End If ' '  original marker start rule 66886

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" by default, and "2" in two situations. The first is iBasePType 26. The second is
    ''' iBasePType 25 when the Operating Panel (Exterior View) answer is "Center Panel Operating
    ''' Left" or "Center Panel Operating Right".
    ''' </summary>
    Private Function GetWindowPartValue_Case380(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Associated Objects
        Dim win = New WindowInfo_WNPV380(oWindow)

        ' Case 66313
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        ' This rule always fires, so "1" is the fallback that rule 71712 may overwrite.
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(66313, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 66313
        '             # .Set Properties("Part Position", 0, 0, 380, 0, 0)
        NCS_WopBomRuleClass.SetMainProperties(71712, 0, 0, 380, 0, 0)

        ' Case 71712
        ' STDVALUE: = "2"
        ' IF (win.iBasePType = MODULAR_CENTERPANEL Or _
        bCondition = (win.iBasePType = 26)
        ' Tried only when the type is not 26. AndAlso keeps the answer lookup from running unless
        ' the type is 25.
        If Not bCondition Then
            ' win.iBasePType = CENTERPANELOPERATING And _
            bCondition = ((win.iBasePType = 25) _
                        AndAlso (CSRuleVariableValue(NCS_WopBomRuleClass, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", 1, win.QV2_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left"))
        End If
        ' A second lookup of the same answer, which differs from the previous test only in
        ' accepting the Right variant. It runs only when the previous test failed.
        If Not bCondition Then
            ' win.iBasePType = CENTERPANELOPERATING And _
            bCondition = ((win.iBasePType = 25) _
                        AndAlso (CSRuleVariableValue(NCS_WopBomRuleClass, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", 1, win.QV2_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right"))
        End If
        ' For example, type 25 with "Center Panel Operating Right" gives "2", while type 25 with
        ' any other answer keeps "1".
        If bCondition Then
            sNewValue = "2"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(71712, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "2")
        End If ' '  original marker start rule 71712

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, under rule 66319.
    ''' </summary>
    Private Function GetWindowPartValue_Case392(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Case 66319
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            ' Logged once with value "1". No condition or window data is involved.
            AddHistoryLogEntryStandardValueRule(66319, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 66319

        ' Return result
        Return sPartValue

    End Function

    ''' <summary>
    ''' Returns "1" for every window, or "2" when iBasePType is 26.
    ''' </summary>
    Private Function GetWindowPartValue_Case393(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim sPartValue As String = String.Empty

        Dim oWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim NCS_WopBomRuleClass As New BOMRule
        NCS_WopBomRuleClass.Window = oWindow
        NCS_WopBomRuleClass.Wrapping = oWrapping
        NCS_WopBomRuleClass.GrilleApp = oGrilleApp

        Dim sNewValue As String = String.Empty
        Dim bCondition As Boolean

        ' Associated Objects
        Dim win = New WindowInfo_WNPV393(oWindow)

        ' Case 66325
        ' STDVALUE: = "1"
        ' IF (true)
        bCondition = True
        ' Always fires first, so "1" is the default.
        If bCondition Then
            sNewValue = "1"
            sPartValue = sNewValue
            AddHistoryLogEntryStandardValueRule(66325, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "1")
        End If ' '  original marker start rule 66325
        ' Case 71714
        ' STDVALUE: = "2"
        ' IF (win.iBasePType = MODULAR_CENTERPANEL)
        bCondition = (win.iBasePType = 26)
        ' Unlike the similar test in case 380, this rule checks only type 26, with no question
        ' answers. Any other type keeps "1".
        If bCondition Then
            sNewValue = "2"
            sPartValue = sNewValue
            ' When this rule fires, the history holds two entries, 66325 and then 71714, and the
            ' value returned is the "2" from the later one.
            AddHistoryLogEntryStandardValueRule(71714, sPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Descend, BomHistoryTargets.Part, "2")
        End If ' '  original marker start rule 71714

        ' Return result
        Return sPartValue

    End Function

End Class
