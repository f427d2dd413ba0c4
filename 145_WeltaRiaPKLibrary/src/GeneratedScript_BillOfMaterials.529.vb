' Computes bill-of-materials part quantities for windows, one private function per case number,
' each taking the source window, assembly ID and part ID and returning the quantity as a string.
' Every case first reads the window's parent wrapping and grille app into a BOMRule. It then
' applies its rules in order to a running string value, rc, and writes a history log entry with a
' rule number after each step. Most cases set a fixed quantity of 1. Case 481 picks one of two
' helper functions by series ID, and cases 481 and 483 derive the quantity from frame height or
' width through arithmetic steps that parse rc and each constant as Single before combining them.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Generated Window BOM Rules , Window Window Functions "

    ''' <summary>
    ''' Returns "1" for any window, because the single rule block has no condition on window
    ''' properties. SourceWindow must still be a real window, since its properties are read before
    ''' the rule runs.
    ''' </summary>
    Private Function GetWindowPartValue_Case501(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' Reading ParentWrapping throws if SourceWindow is Nothing, so every case in this file
        ' needs a window from its caller.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            ' Logged after rc is assigned, so the entry receives the same value that the function
            ' returns, along with rule 69529 and the literal it was set from.
            AddHistoryLogEntryStandardValueRule(69529, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Fixed-quantity case: the result is "1" whatever the window; only the history rule number
    ''' (69530) sets it apart from case 501.
    ''' </summary>
    Private Function GetWindowPartValue_Case492(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69530, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Same fixed pattern as case 501. The window and assembly do not influence the returned "1",
    ''' and rule 69562 is what the history records.
    ''' </summary>
    Private Function GetWindowPartValue_Case505(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69562, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Returns "1" unconditionally; rc starts empty and is replaced once, so no arithmetic or parse
    ''' step can fail here.
    ''' </summary>
    Private Function GetWindowPartValue_Case486(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69261, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Fixed quantity of 1 logged under rule 69272; changing the literal requires changing both the
    ''' assigned value and the last log argument to keep history consistent.
    ''' </summary>
    Private Function GetWindowPartValue_Case488(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69272, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Returns "1"; the wrapping and grille app are read from the window only to fill the BOMRule,
    ''' and no step depends on them.
    ''' </summary>
    Private Function GetWindowPartValue_Case489(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69380, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Fixed quantity "1" recorded as rule 69381; there is no branch on series or dimensions.
    ''' </summary>
    Private Function GetWindowPartValue_Case490(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69381, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Returns "1" for every window; the history entry uses rule 69383 with a SetValueTo action on
    ''' the part quantity.
    ''' </summary>
    Private Function GetWindowPartValue_Case491(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69383, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Same fixed-quantity shape; rule 69520 is logged and "1" is returned regardless of AssemblyID
    ''' or PartID.
    ''' </summary>
    Private Function GetWindowPartValue_Case504(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69520, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' The quantity comes from frame height, and the formula is chosen by series: series 21 to 24
    ''' use one helper, and all other series use the other.
    ''' </summary>
    Private Function GetWindowPartValue_Case481(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        ' winProps exposes iSeriesID, which alone decides which helper computes the quantity.
        Dim winProps As New WindowInfo_WNPV481(oWindow)
        ' The lookup attributes, built from the window and assembly, are what
        ' GetWindowDimensionValue reads inside the helpers.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This condition is the exact complement of the next one, so exactly one helper runs and
        ' rc never passes through both.
        If Not winProps.iSeriesID = 21 AndAlso _
                        Not winProps.iSeriesID = 22 AndAlso _
                        Not winProps.iSeriesID = 23 AndAlso _
                        Not winProps.iSeriesID = 24 Then

            ' rc is still empty here and is passed by value; the helper's return replaces it.
            rc = GetWindowPartValue_Case481_R88998(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        If winProps.iSeriesID = 21 OrElse _
                        winProps.iSeriesID = 22 OrElse _
                        winProps.iSeriesID = 23 OrElse _
                        winProps.iSeriesID = 24 Then

            ' For series 21 to 24 the result is (height + 1) × 2 ÷ 12 instead of a plain division.
            rc = GetWindowPartValue_Case481_R89000(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        End If
        Return (rc)
    End Function
	''' <summary>
	''' Method containing rules for case 481 excluding rules R89000 
	''' </summary>
	''' <param name="AssemblyID">Assembly identifier</param>
	''' <param name="PartID">Part Identifier</param>
	''' <param name="rc">return code</param>
	''' <param name="oRule">BOM Rule</param>
	''' <param name="winProps">Window attributes</param>
	''' <param name="oAttributes">Lookup Routine Attributes</param>
	''' <returns>rc</returns>
	''' <remarks>
	''' rule
	''' actions to undo
	''' actions to redo
	''' </remarks>
    Private Function GetWindowPartValue_Case481_R88998(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV481, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Starts from the frame height and divides it by 12, or by 6 for series 1 and 18. A height
        ' of 60 gives 5, or 10 for series 1 or 18. The two divisor blocks have complementary
        ' conditions, so exactly one division applies.
        Dim sValue As String = String.Empty
        Dim tempValue1, tempValue2 As Single
        tempValue1 = 0 : tempValue2 = 0
        'rule
        If True Then

            ' The incoming rc is discarded; the quantity is rebuilt from the Frame Height
            ' dimension of the lookup attributes.
            sValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sValue

            AddHistoryLogEntryVirtualFunctionRule(69221, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "Get Dimension Value (Window)", "Frame Height")

        End If
        'actions to undo
        If Not winProps.iSeriesID = 1 AndAlso _
                        Not winProps.iSeriesID = 18 Then

            sValue = "12"
            ' FormatAsSingle serves as a parse test: the division runs only when rc reads as a
            ' number, and the result is turned back into text with SingleToString.
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    tempValue1 = tempValue1 / tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    ' Reached only if the constant divisor fails to parse; the divisor text then
                    ' becomes the quantity.
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty height yields a formatted error string naming rule 73545 and the
                ' operation. A non-empty value that does not parse passes through unchanged.
                rc = String.Format(Me.m_sError, (73545).ToString, "divide by")
            End If

            ' Logged whether or not the division happened, so the history shows the attempted step
            ' with whatever rc now holds.
            AddHistoryLogEntryStandardValueRule(73545, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.PartQuantity, "12")

        End If
        'actions to redo
        If winProps.iSeriesID = 1 OrElse _
                        winProps.iSeriesID = 18 Then

            ' Series 1 and 18 use half the divisor, so their quantity is double that of other
            ' series for the same height.
            sValue = "6"
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    tempValue1 = tempValue1 / tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, (73547).ToString, "divide by")
            End If

            AddHistoryLogEntryStandardValueRule(73547, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.PartQuantity, "6")

        End If
        Return (rc)
    End Function

	 ''' <summary>
	 ''' Method containing rules for case 481 on or after rule R89000
	 ''' </summary>
	 ''' <param name="AssemblyID">Assembly identifier</param>
	 ''' <param name="PartID">Part Identifier</param>
	 ''' <param name="rc">return code</param>
	 ''' <param name="oRule">BOM Rule</param>
	 ''' <param name="winProps">Window attributes</param>
	 ''' <param name="oAttributes">Lookup Routine Attributes</param>
	 ''' <returns>rc</returns>
	 ''' <remarks>
	 ''' rule
	 ''' actions to undo
	 ''' actions to redo
	 ''' </remarks>
    Private Function GetWindowPartValue_Case481_R89000(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV481, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Computes (height + 1) × 2 ÷ 12 in that order; a height of 60 gives 61, then 122, then
        ' about 10.17. All three steps sit in one unconditional block, so every window routed here
        ' gets the full formula.
        Dim sValue As String = String.Empty
        Dim tempValue1, tempValue2 As Single
        tempValue1 = 0 : tempValue2 = 0
        'rule
        If True Then

            sValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sValue

            ' The history rule number differs from the other helper's (88999 versus 69221), which
            ' keeps the two formulas distinguishable in the log.
            AddHistoryLogEntryVirtualFunctionRule(88999, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "Get Dimension Value (Window)", "Frame Height")
            'actions to undo

            sValue = "1"
            ' Each step parses rc again. If rc does not parse, later steps leave it as it is,
            ' because their fallback fires only on an empty string.
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    tempValue1 = tempValue1 + tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty frame height stops the chain here with an error string naming rule
                ' 89001.
                rc = String.Format(Me.m_sError, (89001).ToString, "add to")
            End If

            AddHistoryLogEntryStandardValueRule(89001, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddTo, BomHistoryTargets.PartQuantity, "1")

            'actions to redo

            sValue = "2"
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    ' The multiplication comes after the add, so the +1 is doubled too: 61 × 2 =
                    ' 122, not 60 × 2 + 1 = 121.
                    tempValue1 = tempValue1 * tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, (89002).ToString, "multiply by")
            End If

            AddHistoryLogEntryStandardValueRule(89002, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MultiplyBy, BomHistoryTargets.PartQuantity, "2")

            sValue = "12"
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    ' The final division by 12 turns the doubled height into the returned
                    ' quantity; SingleToString decides how many decimals remain.
                    tempValue1 = tempValue1 / tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, (89003).ToString, "divide by")
            End If

            AddHistoryLogEntryStandardValueRule(89003, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.PartQuantity, "12")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Derives the quantity from frame width: width − 2.625, plus 0.125 for series 21 to 24, then
    ''' divided by 12 and multiplied by 4. A width of 36 gives 33.375, 2.78125 and 11.125. For
    ''' series 21 to 24 it gives 33.5, about 2.7917 and about 11.1667.
    ''' </summary>
    Private Function GetWindowPartValue_Case483(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        Dim tempValue1, tempValue2 As Single
        Dim winProps As New WindowInfo_WNPV483(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'rule

        'actions to undo
        If (True) Then

            ' The fixed 4 is logged as its own step and then replaced by the frame width two
            ' statements later, so the returned value does not depend on it.
            sValue = "4"
            rc = sValue

            AddHistoryLogEntryStandardValueRule(69227, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "4")

            ' From here on, rc holds the frame width, and every remaining step adjusts it in
            ' place.
            sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sValue

            AddHistoryLogEntryVirtualFunctionRule(88846, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "Get Dimension Value (Window)", "Frame Width")

            ' 2.625 is subtracted before the series check, so series 21 to 24 end up with a net
            ' width − 2.5.
            sValue = "2.625"
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    tempValue1 = tempValue1 - tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty width yields an error string naming rule 88847; the later steps then
                ' see a non-empty value and do not overwrite it with their own errors.
                rc = String.Format(Me.m_sError, (88847).ToString, "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(88847, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SubtractFrom, BomHistoryTargets.PartQuantity, "2.625")

        End If
        'actions to redo
        If winProps.iSeriesID = 21 OrElse _
                        winProps.iSeriesID = 22 OrElse _
                        winProps.iSeriesID = 23 OrElse _
                        winProps.iSeriesID = 24 Then

            ' Only series 21 to 24 add back 0.125; other series skip this block and carry width −
            ' 2.625 into the division.
            sValue = "0.125"
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    tempValue1 = tempValue1 + tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, (88848).ToString, "add to")
            End If

            AddHistoryLogEntryStandardValueRule(88848, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddTo, BomHistoryTargets.PartQuantity, "0.125")

        End If

        'rule

        If (True) Then

            ' Dividing by 12 and then multiplying by 4 scales the adjusted width by one third.
            ' Because the intermediate result is rounded as Single, the last digits can differ
            ' from a direct division by 3.
            sValue = "12"
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    tempValue1 = tempValue1 / tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, (88849).ToString, "divide by")
            End If

            AddHistoryLogEntryStandardValueRule(88849, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideBy, BomHistoryTargets.PartQuantity, "12")

            ' The multiplier runs on the already divided value; reversing the two steps would give
            ' the same number only up to Single rounding.
            sValue = "4"
            If FormatAsSingle(rc, tempValue1) Then
                If FormatAsSingle(sValue, tempValue2) Then
                    tempValue1 = tempValue1 * tempValue2
                    rc = SingleToString(tempValue1)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(Me.m_sError, (88850).ToString, "multiply by")
            End If

            AddHistoryLogEntryStandardValueRule(88850, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.MultiplyBy, BomHistoryTargets.PartQuantity, "4")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Fixed quantity case: "1" is returned and logged as rule 69228 for any window.
    ''' </summary>
    Private Function GetWindowPartValue_Case482(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69228, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Returns "1" regardless of series or dimensions; rule 69233 marks the step in the history.
    ''' </summary>
    Private Function GetWindowPartValue_Case485(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69233, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Same fixed shape as its neighbours; only rule 69234 identifies this case's single step.
    ''' </summary>
    Private Function GetWindowPartValue_Case484(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69234, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Returns "1" with rule 69235; no parse or arithmetic step exists, so no error string can be
    ''' produced.
    ''' </summary>
    Private Function GetWindowPartValue_Case487(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69235, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Fixed quantity of 1 recorded under rule 68945; AssemblyID and PartID are used only for the
    ''' log entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case474(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(68945, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Returns "1" for every window; the history entry records rule 69028 as a SetValueTo on part
    ''' quantity.
    ''' </summary>
    Private Function GetWindowPartValue_Case477(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69028, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Fixed case logged as rule 69029; the window is read only to fill the unconditional rule
    ''' context.
    ''' </summary>
    Private Function GetWindowPartValue_Case476(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69029, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Returns "1"; rule 69049 is the only history entry this case writes.
    ''' </summary>
    Private Function GetWindowPartValue_Case478(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69049, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Same fixed-quantity pattern; rule 69050 is logged and the window's properties play no part
    ''' in the result.
    ''' </summary>
    Private Function GetWindowPartValue_Case479(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69050, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function
    ''' <summary>
    ''' Fixed quantity "1" logged as rule 69220; like the other fixed cases, it needs a window only
    ''' because the wrapping and grille app are read up front.
    ''' </summary>
    Private Function GetWindowPartValue_Case480(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = System.String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sValue As String = System.String.Empty
        If (True) Then

            sValue = "1"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69220, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueTo, BomHistoryTargets.PartQuantity, "1")

        End If
        Return (rc)
    End Function

#End Region

End Class
