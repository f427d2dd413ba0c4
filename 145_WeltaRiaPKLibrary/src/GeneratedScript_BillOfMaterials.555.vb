' Computes bill-of-materials quantity strings for single window parts, with one private function
' per case number; every function returns its result as a string and records each step through the
' history-log helpers it inherits. Simple cases return a fixed number, while the others start from
' a CustomBOMValue lookup and run it through a chain of add, multiply and divide steps. Each step
' parses the running value and the operand with FormatAsSingle, works in Single precision and
' writes the result back with SingleToString. Cases 49 and 50 hand their result to a second
' routine when the window's sBasePType contains "Sliding". That routine replaces the value with
' one built from other lookups.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports System.Runtime.InteropServices

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Always yields "1" and records it as a Calc step on the quantity, under rule 14167.
    ''' </summary>
    Private Function GetWindowPartValue_Case60(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' SourceWindow must not be Nothing, since its ParentWrapping and Grilleapp are read here
        ' before anything else.
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        ' The rule object bundles the window, its parent wrapping and its grille app, and every
        ' case builds it the same way; only the sliding helpers of cases 49 and 50 receive it.
        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        ' The condition is constant, so the fixed value is always assigned and logged.
        If True Then
            rc = "1"
            ReturnValue = rc
            ' The log entry carries both the resulting value and the literal it came from, so the
            ' history shows the source of the quantity.
            AddHistoryLogEntryStandardValueRule(14167, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Same shape as case 60: always "1", logged under rule 14161.
    ''' </summary>
    Private Function GetWindowPartValue_Case61(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(14161, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "1", logged under rule 14130.
    ''' </summary>
    Private Function GetWindowPartValue_Case48(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(14130, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Quantity is door panel width times the decreased Frame Height, divided by 144, and only the
    ''' division result is rounded. Example: width 30 and a decreased height of 50 give 1500, then
    ''' 1500 / 144 = 10.4167, which rounding up in quarter steps makes 10.5. A sliding base type
    ''' then replaces the value (see the helper).
    ''' </summary>
    Private Function GetWindowPartValue_Case49(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        ' dValue holds the running number and dIncrement holds the operand of the current step;
        ' both are refilled by FormatAsSingle at every step.
        Dim dValue As Single = 0
        Dim dIncrement As Single = 0

        ' Built before any arithmetic so that its sBasePType can decide at the end whether the
        ' sliding helper takes over.
        Dim winProps_guidewaynumber As New WindowInfo_WNPV49(oSourceWindow)

        ' One attribute set, tied to this window and assembly, feeds every lookup in this case and
        ' in its helper; each lookup wraps it in a fresh CustomBOMValueParam.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            rc = CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(oAttributes))
            ReturnValue = rc
            AddHistoryLogEntryCustomFunctionRule(8113, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "GetDoorPanelWidth")
            ' rc now holds the second operand, while ReturnValue still holds the looked-up width,
            ' so the two must not be swapped.
            rc = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "4")
            ' If both operands parse, they are multiplied. If only the operand fails to parse, the
            ' operand text becomes the result, so an error string from the lookup travels on. A
            ' non-numeric running value is kept as it is.
            If FormatAsSingle(ReturnValue, dValue) Then
                If FormatAsSingle(rc, dIncrement) Then
                    dValue = dValue * dIncrement
                    ReturnValue = SingleToString(dValue)
                Else
                    ReturnValue = rc
                End If
            Else
                ' Only an empty running value is replaced by the formatted m_sError text, using
                ' the same rule ID that the following history entry logs.
                If ReturnValue.Length = 0 Then
                    'Unable to multiply the current value {0} by {1} 
                    ReturnValue = String.Format(m_sError, "8114", "multiply by")
                End If
            End If
            ' The virtual-function entry records the function label and both arguments, so the
            ' history can show how the operand was produced.
            AddHistoryLogEntryVirtualFunctionRule(8114, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Mult, BomHistoryTargets.Quantity, "Decrease Dimension Value (Window)", "Frame Height", "4")
            ' The divisor goes through the same string-parse path as looked-up values, so a failed
            ' earlier step still yields a string rather than an exception.
            rc = "144"
            If FormatAsSingle(ReturnValue, dValue) Then
                If FormatAsSingle(rc, dIncrement) Then
                    dValue = dValue / dIncrement
                    ' Rounding happens only after the division; the product logged under 8114
                    ' stays unrounded.
                    dValue = Round(dValue, 0.25F, RoundingDirections.Up)
                    ReturnValue = SingleToString(dValue)
                Else
                    ReturnValue = rc
                End If
            Else
                If ReturnValue.Length = 0 Then
                    'Unable to divide the current value {0} by {1} 
                    ReturnValue = String.Format(m_sError, "14163", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(14163, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "144")
        End If
        ' IsNullOrEmpty runs first, and AndAlso stops IndexOf from being called on Nothing. The
        ' match ignores case and position, so "Sliding" anywhere in values such as "SLIDING" or
        ' "Double sliding" takes the branch.
        If Not String.IsNullOrEmpty(winProps_guidewaynumber.sBasePType) AndAlso winProps_guidewaynumber.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' When this branch runs, the earlier result survives only in its history entries,
            ' because the helper starts over from its own lookup.
            ReturnValue = GetWindowPartValue_Case49_R67705(AssemblyID, PartID, ReturnValue, oRule, winProps_guidewaynumber, oAttributes)
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Sliding variant for case 49: (GETCURRENTAINST260 + 4) times GETCURRENTAINST623, divided by
    ''' 144, with no rounding. Example: 60 + 4 = 64, times 2 = 128, and 128 / 144 gives about
    ''' 0.8889, which is returned as is. It writes its own history entries under rules 67706 to
    ''' 67709.
    ''' </summary>
    Private Function GetWindowPartValue_Case49_R67705(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV49, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dIncrement As Single = 0
        If True Then
            sValue = CustomBOMValue("GETCURRENTAINST260", New CustomBOMValueParam(oAttributes))
            ' rc is passed ByVal, so overwriting it here discards the incoming value without
            ' changing the caller's variable; the caller takes the returned string instead.
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(67706, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "GETCURRENTAINST260")
            sValue = "4"
            ' The add step follows the same pattern as the other steps: an unparsable operand
            ' becomes the result, and only an empty running value gets the error text.
            If FormatAsSingle(rc, dValue) Then
                If FormatAsSingle(sValue, dIncrement) Then
                    dValue = dValue + dIncrement
                    rc = SingleToString(dValue)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "67707", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(67707, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Quantity, "4")
            ' The second lookup is fetched after the add step has been logged. If it doesn't
            ' parse, its text replaces the running value in the multiply step.
            sValue = CustomBOMValue("GETCURRENTAINST623", New CustomBOMValueParam(oAttributes))
            If FormatAsSingle(rc, dValue) Then
                If FormatAsSingle(sValue, dIncrement) Then
                    dValue = dValue * dIncrement
                    rc = SingleToString(dValue)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "67709", "multiply by")
                End If
            End If
            AddHistoryLogEntryCustomFunctionRule(67709, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Mult, BomHistoryTargets.Quantity, "GETCURRENTAINST623")
            ' A constant divisor of 144 means this step can't divide by zero; a zero from
            ' GETCURRENTAINST623 only makes the product zero.
            sValue = "144"
            If FormatAsSingle(rc, dValue) Then
                If FormatAsSingle(sValue, dIncrement) Then
                    dValue = dValue / dIncrement
                    rc = SingleToString(dValue)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "67708", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(67708, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "144")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Quantity is (door panel width plus decreased Frame Height) times 2, divided by 12 and
    ''' rounded up in quarter steps. Example: 30 + 50 = 80, times 2 = 160, and 160 / 12 = 13.333,
    ''' which rounds up to 13.5. A sliding base type replaces the value through its helper.
    ''' </summary>
    Private Function GetWindowPartValue_Case50(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim dValue As Single = 0
        Dim dIncrement As Single = 0

        ' Same role as in case 49: its sBasePType is read only after the main computation, to pick
        ' the sliding path.
        Dim winProps_guidewaynumber As New WindowInfo_WNPV50(oSourceWindow)

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            rc = CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(oAttributes))
            ReturnValue = rc
            AddHistoryLogEntryCustomFunctionRule(51612, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "GetDoorPanelWidth")
            ' Unlike case 49, this operand is added to the width rather than multiplied with it.
            rc = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "4")
            If FormatAsSingle(ReturnValue, dValue) Then
                If FormatAsSingle(rc, dIncrement) Then
                    dValue = dValue + dIncrement
                    ReturnValue = SingleToString(dValue)
                Else
                    ReturnValue = rc
                End If
            Else
                If ReturnValue.Length = 0 Then
                    ReturnValue = String.Format(m_sError, "51613", "add to")
                End If
            End If
            ' The add result is logged before the doubling, so each history entry shows the value
            ' after its own step.
            AddHistoryLogEntryVirtualFunctionRule(51613, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Quantity, "Decrease Dimension Value (Window)", "Frame Height", "4")
            rc = "2"
            If FormatAsSingle(ReturnValue, dValue) Then
                If FormatAsSingle(rc, dIncrement) Then
                    dValue = dValue * dIncrement
                    ReturnValue = SingleToString(dValue)
                Else
                    ReturnValue = rc
                End If
            Else
                If ReturnValue.Length = 0 Then
                    ReturnValue = String.Format(m_sError, "51614", "multiply by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(51614, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Mult, BomHistoryTargets.Quantity, "2")
            rc = "12"
            If FormatAsSingle(ReturnValue, dValue) Then
                If FormatAsSingle(rc, dIncrement) Then
                    dValue = dValue / dIncrement
                    ' Only the final division is rounded; the sum and the doubled value stay as
                    ' computed.
                    dValue = Round(dValue, 0.25F, RoundingDirections.Up)
                    ReturnValue = SingleToString(dValue)
                Else
                    ReturnValue = rc
                End If
            Else
                If ReturnValue.Length = 0 Then
                    'Unable to divide the current value {0} by {1} 
                    ReturnValue = String.Format(m_sError, "51627", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(51627, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "12")
        End If
        ' Same case-insensitive "Sliding" test as in case 49, guarded against a missing base type.
        If Not String.IsNullOrEmpty(winProps_guidewaynumber.sBasePType) AndAlso winProps_guidewaynumber.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' The helper's result fully replaces the value computed above.
            ReturnValue = GetWindowPartValue_Case50_R67711(AssemblyID, PartID, ReturnValue, oRule, winProps_guidewaynumber, oAttributes)
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Sliding variant for case 50: (GETCURRENTAINST260 + GETCURRENTAINST623) times 2, divided by
    ''' 12, with no rounding. Example: 30 + 40 = 70, times 2 = 140, and 140 / 12 gives about 11.667,
    ''' which is returned unrounded. It logs under rules 67710 to 67714.
    ''' </summary>
    Private Function GetWindowPartValue_Case50_R67711(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV50, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        Dim dValue As Single = 0
        Dim dIncrement As Single = 0
        If True Then
            sValue = CustomBOMValue("GETCURRENTAINST260", New CustomBOMValueParam(oAttributes))
            rc = sValue
            AddHistoryLogEntryCustomFunctionRule(67710, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "GETCURRENTAINST260")
            ' Both addends come from lookups. If the second one doesn't parse, its text becomes
            ' the running value.
            sValue = CustomBOMValue("GETCURRENTAINST623", New CustomBOMValueParam(oAttributes))
            If FormatAsSingle(rc, dValue) Then
                If FormatAsSingle(sValue, dIncrement) Then
                    dValue = dValue + dIncrement
                    rc = SingleToString(dValue)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "67712", "add to")
                End If
            End If
            AddHistoryLogEntryCustomFunctionRule(67712, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Quantity, "GETCURRENTAINST623")
            sValue = "2"
            If FormatAsSingle(rc, dValue) Then
                If FormatAsSingle(sValue, dIncrement) Then
                    dValue = dValue * dIncrement
                    rc = SingleToString(dValue)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "67713", "multiply by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(67713, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Mult, BomHistoryTargets.Quantity, "2")
            ' The divisor is a nonzero constant, so a failed result can only come from an
            ' unparsable running value.
            sValue = "12"
            If FormatAsSingle(rc, dValue) Then
                If FormatAsSingle(sValue, dIncrement) Then
                    dValue = dValue / dIncrement
                    rc = SingleToString(dValue)
                Else
                    rc = sValue
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "67714", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(67714, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "12")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Quantity is door panel width divided by 12, rounded to the closest quarter. Example: 31 / 12
    ''' = 2.5833, which lies 0.0833 from 2.5 and 0.1667 from 2.75, so the result is 2.5.
    ''' </summary>
    Private Function GetWindowPartValue_Case51(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim dValue As Single = 0
        Dim dIncrement As Single = 0

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            rc = CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(oAttributes))
            ReturnValue = rc
            AddHistoryLogEntryCustomFunctionRule(51514, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "GetDoorPanelWidth")
            ' The divisor "12" passes through the same string parse as a looked-up operand would.
            rc = "12"
            If FormatAsSingle(ReturnValue, dValue) Then
                If FormatAsSingle(rc, dIncrement) Then
                    dValue = dValue / dIncrement
                    'these come back with a much smaller decimal than we are measuring. We will round to even out the decimals 
                    dValue = Round(dValue, 0.25F, RoundingDirections.Closest)
                    ReturnValue = SingleToString(dValue)
                Else
                    ReturnValue = rc
                End If
            Else
                If ReturnValue.Length = 0 Then
                    'Unable to divide the current value {0} by {1} 
                    ReturnValue = String.Format(m_sError, "51631", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(51631, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "12")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "1", logged under rule 14129.
    ''' </summary>
    Private Function GetWindowPartValue_Case52(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(14129, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "1", logged under rule 14177.
    ''' </summary>
    Private Function GetWindowPartValue_Case53(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(14177, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Quantity is the overall width rounded to a whole number, then halved without further
    ''' rounding. Example: 71.6 becomes 72 and then 36, while 70.6 becomes 71 and then 35.5.
    ''' </summary>
    Private Function GetWindowPartValue_Case40(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        Dim dValue As Single = 0
        Dim dIncrement As Single = 0

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            rc = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(oAttributes))
            ReturnValue = rc
            ' A lookup result that doesn't parse is left untouched here. The divide step then
            ' keeps it, because it is not empty.
            If FormatAsSingle(ReturnValue, dValue) Then
                ' Rounding happens before the history entry, so the log records the rounded width,
                ' not the raw lookup value.
                ReturnValue = SingleToString(Round(dValue, 1.0F, RoundingDirections.Closest))
            End If
            AddHistoryLogEntryCustomFunctionRule(48250, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "GetOverallWidth")
            rc = "2"
            ' This halved result is returned as computed, so a half value such as 35.5 can remain.
            If FormatAsSingle(ReturnValue, dValue) Then
                If FormatAsSingle(rc, dIncrement) Then
                    dValue = dValue / dIncrement
                    ReturnValue = SingleToString(dValue)
                Else
                    ReturnValue = rc
                End If
            Else
                If ReturnValue.Length = 0 Then
                    'Unable to divide the current value {0} by {1} 
                    ReturnValue = String.Format(m_sError, "51819", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(51819, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Quantity, "2")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "3", logged under rule 51513.
    ''' </summary>
    Private Function GetWindowPartValue_Case42(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "3"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(51513, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "3")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "1", logged under rule 50325.
    ''' </summary>
    Private Function GetWindowPartValue_Case43(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(50325, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "2", logged under rule 50329.
    ''' </summary>
    Private Function GetWindowPartValue_Case44(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "2"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(50329, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "2")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "1", logged under rule 14162.
    ''' </summary>
    Private Function GetWindowPartValue_Case46(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(14162, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "1", logged under rule 14166.
    ''' </summary>
    Private Function GetWindowPartValue_Case47(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(14166, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Yields "4" only for assembly 12. For any other AssemblyID it returns an empty string and
    ''' writes no history entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case32(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        ' The result stays at its initial empty string unless the assembly check below passes.
        Dim rc As String = String.Empty
        ' The condition compares only AssemblyID; the window and part play no part in it.
        If AssemblyID = 12 Then
            rc = "4"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(32753, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "4")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "1", logged under rule 50324.
    ''' </summary>
    Private Function GetWindowPartValue_Case33(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "1"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(50324, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "1")
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Always "12", logged under rule 50971, with no lookup or arithmetic.
    ''' </summary>
    Private Function GetWindowPartValue_Case34(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapper As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapper = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapper
        oRule.GrilleApp = oGrilleApp
        Dim rc As String = String.Empty
        If True Then
            rc = "12"
            ReturnValue = rc
            AddHistoryLogEntryStandardValueRule(50971, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Calc, BomHistoryTargets.Quantity, "12")
        End If
        Return ReturnValue
    End Function
End Class
