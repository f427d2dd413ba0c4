' Works out the text value of single bill-of-materials instructions for a window, one method per
' instruction case. Each Case method binds the window, its parent wrapping and its grille app to a
' BOMRule. It builds a per-case WindowInfo object for the series, product type and question
' answers, and a BOMLookupRoutineAttributes for dimension and custom calls. It then runs its rules
' in order: every rule whose condition holds overwrites the result, so the last match wins, and
' the result stays empty when none match. Dimension rules read the frame height or width and
' subtract a fixed offset, either through DecreaseWindowDimensionValue or through an _R helper
' that takes the running value as rc and returns it. Other rules return a lookup-table value, a
' fixed letter code or the output of a named custom routine, and each applied rule records a
' history entry under its own rule number.
Imports ZALDETIA.DataServices
Imports ZALDETIA.DataObjects
Imports ZALDETIA.ConfigurationServices
Imports ZALDETIA.Services
Imports ZALDETIA.Foundation.Utilities
Imports ZALDETIA.Foundation.Utilities.Solver
Imports ZALDETIA.Language
Imports ZALDETIA.ScriptEngine
Imports ZALDETIA.Foundation.Utilities.Network
Imports ZALDETIA.LockManagerService
Imports ZALDETIA.Services.RemoteDataAccess
Imports WeltaRia.PKDataTransport
Imports WeltaRia.PKTableBuilder
Imports ZALDETIA.Services.PlugIn
Imports ZALDETIA.Foundation.Utilities.ErrorHandling
Imports ZALDETIA.Foundation.Utilities.Data
Imports ZALDETIA.Foundation.Utilities.Diagnostics

Imports PK140.PKEnums.Enums
Imports PK140.PKUserData.Data

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " GetWindowInstructionValue (GeneratedScript_BillOfMaterials - Part 362) "

    ''' <summary>
    ''' Rule helper that returns the frame height less 5.25, with the same body as
    ''' GetWindowInstructionValue_Case748_R68341 but different history rule numbers. Whatever the
    ''' caller passes in rc is discarded, because the height lookup overwrites it first.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case749_R68339(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV749, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'This is the actual rule code.
        Dim sValue As String = String.Empty
        ' fValue receives the parsed running value and fArg the parsed offset; both start at zero,
        ' but each is only used after its own parse has succeeded.
        Dim fValue As Single = 0
        Dim fArg As Single = 0

        ' The condition is constant, so the rule body always runs once this helper is called; any
        ' series test is made by the caller.
        If True Then

            ' The height comes from the routine attributes, not from oRule or winProps, and
            ' becomes the starting value for the subtraction below.
            sValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            ' The lookup result is stored in rc before logging so that the history entry for rule
            ' 66828 records the raw height, before any offset is taken off.
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(66828, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Get Dimension Value (Window)", New String() {"Frame Height"})
            ' sValue is reused to hold the offset text; it is parsed like any other value rather
            ' than held as a number.
            sValue = "5.25"


            ' Subtraction happens only when both the running value and the offset parse as Single.
            ' For example, a height of "60" gives 60 - 5.25 = 54.75, written back as text by
            ' SingleToString.
            If (FormatAsSingle(rc, fValue)) Then
                ' If the offset failed to parse, the offset text itself would replace the result;
                ' with a literal numeric offset this branch is expected to be skipped.
                If (FormatAsSingle(sValue, fArg)) Then
                    fValue = fValue - fArg
                    rc = SingleToString(fValue)
                Else
                    ' Falls back to the raw offset text, so the caller would receive "5.25"
                    ' instead of a computed height.
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty height yields the m_sError message built from this rule number and the
                ' verb phrase; a non-empty, non-numeric height is passed through unchanged and no
                ' error text is produced.
                rc = String.Format(m_sError, "66832", "subtract from")
            End If

            ' The Subtract history entry is written whatever branch was taken, so it may log a
            ' result, an error message or an unchanged non-numeric value.
            AddHistoryLogEntryStandardValueRule(66832, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Part, "5.25")
        End If

        ' Returns the adjusted height, an error message, or the unchanged lookup text.
        Return rc
    End Function

    ''' <summary>
    ''' Instruction case 748: series 1 gets frame height minus 5.25 through the helper, series 18
    ''' gets frame height decreased by 2, and every other series returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case748(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        ' Reads the wrapping and grille app from the window, so SourceWindow must not be Nothing;
        ' there is no guard before these member accesses.
        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        ' The rule object carries the window context; for this case it is only passed on to the
        ' helper.
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        ' Series ID and question answers for the rules below are taken from this per-case info
        ' object, built from the same window.
        Dim wiUniqueVariableName As New WindowInfo_WNAIV748(oSourceWindow)
        ' Attributes pair the window with the assembly ID and are what the dimension routines read
        ' from.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The helper receives the still-empty sWrapping as rc, but it overwrites rc with the
        ' looked-up height, so the incoming value has no effect.
        If wiuniquevariablename.iSeriesID = 1 Then
            sWrapping = GetWindowInstructionValue_Case748_R68341(AssemblyID, InstructionID, sWrapping, oRule, wiUniqueVariableName, oAttributes)
        End If


        ' Series 1 and series 18 are distinct values, so at most one of the two branches changes
        ' the result.
        If wiuniquevariablename.iSeriesID = 18 Then

            'In QuoteWorks 2.0, this part decreased the Frame Height by 2 inches for the 18 Series.
            sValue = Me.DecreaseWindowDimensionValue(oAttributes, "Frame Height", "2")
            'End sValue
            sWrapping = sValue
            ' Logged as a Lookup against the virtual function name, with the dimension name and
            ' offset as arguments, so the history shows what was decreased and by how much.
            Me.AddHistoryLogEntryVirtualFunctionRule(68342, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Decrease Dimension Value (Window)", New String() {"Frame Height", "2"})
        End If


        ' Empty when the series is neither 1 nor 18.
        Return sWrapping

    End Function

    ''' <summary>
    ''' Subtracts 5.25 from the frame height for case 748; the rule numbers 66829 and 66833 keep its
    ''' history entries apart from the otherwise identical case 749 helper.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case748_R68341(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV748, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'This is the actual rule code.
        Dim sValue As String = String.Empty
        Dim fValue As Single = 0
        Dim fArg As Single = 0

        If True Then

            ' Overwrites the rc passed in by the caller; only the looked-up height feeds the
            ' subtraction.
            sValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(66829, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Get Dimension Value (Window)", New String() {"Frame Height"})
            sValue = "5.25"


            ' Worked example: a height of "48.5" becomes 48.5 - 5.25 = 43.25.
            If (FormatAsSingle(rc, fValue)) Then
                If (FormatAsSingle(sValue, fArg)) Then
                    fValue = fValue - fArg
                    rc = SingleToString(fValue)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty lookup result produces the formatted error for rule 66833 instead of a
                ' number.
                rc = String.Format(m_sError, "66833", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(66833, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Part, "5.25")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Instruction case 630: every window first gets frame height less 0.125, and series 18 then
    ''' replaces that result with frame height less 2.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case630(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        Dim wiUniqueVariableName As New WindowInfo_WNAIV630(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' bSelected is forced true, so the 0.125 rule applies to every series.
        bSelected = True
        If bSelected Then

            ' Decreases the frame height held in the attributes by the offset text; the result is
            ' already a finished value and is not parsed again here.
            sValue = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "0.125")
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(53165, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Decrease Dimension Value (Window)", New String() {"Frame Height", "0.125"})

        End If


        ' The 0.125 result is not passed to this second call; sWrapping is simply replaced by what
        ' the decrease-by-2 call returns, so the offsets do not add up.
        If wiuniquevariablename.iSeriesID = 18 Then

            'In QuoteWorks 2.0, this part decreased the Frame Height by 2 inches for the 18 Series.
            sValue = Me.DecreaseWindowDimensionValue(oAttributes, "Frame Height", "2")
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(68268, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Decrease Dimension Value (Window)", New String() {"Frame Height", "2"})
        End If


        Return sWrapping

    End Function

    ''' <summary>
    ''' Instruction case 761: only series 1 gets a value, the frame height decreased by 13.5; all
    ''' other series return an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case761(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        Dim wiUniqueVariableName As New WindowInfo_WNAIV761(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' No other rule exists in this case, so the series test alone decides whether the result
        ' is empty.
        If wiuniquevariablename.iSeriesID = 1 Then

            sValue = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "13.5")
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(67273, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Decrease Dimension Value (Window)", New String() {"Frame Height", "13.5"})

        End If

        Return sWrapping

    End Function

    ''' <summary>
    ''' Instruction case 759: for series 1, returns the frame height decreased by 5.25 through
    ''' DecreaseWindowDimensionValue rather than through the parse-and-subtract helper used by case
    ''' 748.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case759(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        Dim wiUniqueVariableName As New WindowInfo_WNAIV759(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Any series other than 1 leaves the result empty.
        If wiuniquevariablename.iSeriesID = 1 Then

            sValue = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "5.25")
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(67263, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Decrease Dimension Value (Window)", New String() {"Frame Height", "5.25"})

        End If

        Return sWrapping

    End Function

    ''' <summary>
    ''' Instruction case 742: starts from the frame width for every window, then subtracts an offset
    ''' chosen by series, 1.9375 for series 1 and 1.3125 for series 2, 4, 5, 6, 19, 21, 22, 23 and
    ''' 24.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case742(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        Dim wiUniqueVariableName As New WindowInfo_WNAIV742(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then

            ' The width looked up here becomes the rc input of the series helpers below, which,
            ' unlike the height helpers, do not fetch the dimension themselves.
            sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
            sWrapping = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(72335, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Get Dimension Value (Window)", New String() {"Frame Width"})

        End If


        ' Width 36 with series 1 gives 36 - 1.9375 = 34.0625.
        If wiuniquevariablename.iSeriesID = 1 Then
            sWrapping = GetWindowInstructionValue_Case742_R67265(AssemblyID, InstructionId, sWrapping, oRule, wiUniqueVariableName, oAttributes)
        End If

        ' This series list does not contain 1, so no window gets both offsets; width 36 here gives
        ' 36 - 1.3125 = 34.6875. A series in neither list keeps the plain width.
        If wiuniquevariablename.iSeriesID = 2 OrElse wiuniquevariablename.iSeriesID = 19 OrElse wiuniquevariablename.iSeriesID = 5 OrElse wiuniquevariablename.iSeriesID = 6 OrElse wiuniquevariablename.iSeriesID = 4 OrElse wiuniquevariablename.iSeriesID = 21 OrElse wiuniquevariablename.iSeriesID = 22 OrElse wiuniquevariablename.iSeriesID = 23 OrElse wiuniquevariablename.iSeriesID = 24 Then
            sWrapping = GetWindowInstructionValue_Case742_R72337(AssemblyID, InstructionId, sWrapping, oRule, wiUniqueVariableName, oAttributes)
        End If


        Return sWrapping

    End Function

    ''' <summary>
    ''' Subtracts 1.9375 from the width passed in rc; it relies on Case742 having placed the frame
    ''' width in rc first.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case742_R67265(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV742, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'This is the actual rule code.
        Dim sValue As String = String.Empty
        Dim fValue As Single = 0
        Dim fArg As Single = 0

        If True Then

            ' Only the offset is set here; rc keeps the caller's width.
            sValue = "1.9375"

            ' If the caller's width was not numeric but non-empty, it passes through unchanged and
            ' is still logged as a Subtract.
            If (FormatAsSingle(rc, fValue)) Then
                If (FormatAsSingle(sValue, fArg)) Then
                    fValue = fValue - fArg
                    rc = SingleToString(fValue)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' Error text for an empty width, tagged with rule 66814.
                rc = String.Format(m_sError, "66814", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(66814, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Part, "1.9375")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Subtracts 1.3125 from the width in rc for the multi-series branch of case 742, logging under
    ''' rule 72336.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case742_R72337(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV742, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'This is the actual rule code.
        Dim sValue As String = String.Empty
        Dim fValue As Single = 0
        Dim fArg As Single = 0

        If True Then

            ' Same parse-and-subtract path as the series 1 helper, differing only in the offset
            ' and rule numbers.
            sValue = "1.3125"


            If (FormatAsSingle(rc, fValue)) Then
                If (FormatAsSingle(sValue, fArg)) Then
                    fValue = fValue - fArg
                    rc = SingleToString(fValue)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72336", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(72336, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Part, "1.3125")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Instruction case 741: series 1 gets frame height less 0.1875 through the helper; all other
    ''' series return an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case741(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim wiUniqueVariableName As New WindowInfo_WNAIV741(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' sWrapping is still empty when passed, and the helper replaces it with the looked-up
        ' height before subtracting.
        If wiuniquevariablename.iSeriesID = 1 Then
            sWrapping = GetWindowInstructionValue_Case741_R67268(AssemblyID, InstructionId, sWrapping, oRule, wiUniqueVariableName, oAttributes)
        End If


        Return sWrapping

    End Function

    ''' <summary>
    ''' Returns frame height minus 0.1875; for example a height of "48" gives 47.8125.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case741_R67268(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV741, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'This is the actual rule code.
        Dim sValue As String = String.Empty
        Dim fValue As Single = 0
        Dim fArg As Single = 0

        If True Then

            ' Fetches the height itself, so it does not depend on what the caller placed in rc.
            sValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(66816, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Get Dimension Value (Window)", New String() {"Frame Height"})
            ' The offset is small, so SingleToString decides how the fractional result is written.
            sValue = "0.1875"


            If (FormatAsSingle(rc, fValue)) Then
                If (FormatAsSingle(sValue, fArg)) Then
                    fValue = fValue - fArg
                    rc = SingleToString(fValue)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "66817", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(66817, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract, NonCS_BillOfMaterials.BomHistoryTargets.Part, "0.1875")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Instruction case 757: series 1 gets frame width decreased by 2.1875; others return an empty
    ''' string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case757(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        Dim wiUniqueVariableName As New WindowInfo_WNAIV757(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Width, not height, is the dimension used by this case.
        If wiuniquevariablename.iSeriesID = 1 Then

            sValue = DecreaseWindowDimensionValue(oAttributes, "Frame Width", "2.1875")
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryVirtualFunctionRule(67256, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Decrease Dimension Value (Window)", New String() {"Frame Width", "2.1875"})

        End If

        Return sWrapping

    End Function

    ''' <summary>
    ''' Instruction case 806: first looks up a code from table 449 keyed by series and product
    ''' branding, then overrides it with "D" for series 4 or 22 whose garden door model is Cambered
    ''' Top or Round Top.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case806(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        ' valueGSSSH holds the lookup key and valueGSSSHAttribute the attribute name used for the
        ' table read.
        Dim valueGSSSH As String = ""
        Dim valueGSSSHAttribute As String = ""
        Dim wiUniqueVariableName As New WindowInfo_WNAIV806(oSourceWindow)
        ' Sets the rule's main properties to rule 68749 and instruction 806 before the variable
        ' read below, which receives oRule.
        oRule.SetMainProperties(68749, 0, 806, 0, 0, 0)
        bSelected = True
        If bSelected Then

            ' Records the lookup table identifiers and name on the rule before the lookup is made.
            oRule.SetLookupProperties(385, 449, "Slider Series Header")
            ' The key is the numeric series ID converted to text, for example series 4 becomes
            ' "4".
            valueGSSSH = CStr(wiUniqueVariableName.iSeriesID)
            ' The product-branding answer is read through CSRuleVariableValue with oRule, rather
            ' than taken straight from the info object, and serves as the attribute to look up.
            valueGSSSHAttribute = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV2_UnitType_ProductBrandingAnswer, RuleSections.UnitQuestions, "Unit Type", "Product Branding"))
            ' Reads table "449" for that key and attribute; whatever text comes back, including an
            ' empty one, becomes the current result.
            sValue = DataAccess.LookupAttribute(valueGSSSH, valueGSSSHAttribute, String.Empty, "449")
            sWrapping = sValue
            Me.AddHistoryLogEntryLookupTableRule(68749, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "Slider Series Header")

        End If

        ' The main properties are switched to rule 73090 before the override condition, because
        ' the variable reads in that condition also receive oRule.
        oRule.SetMainProperties(73090, 0, 806, 0, 0, 0)
        ' AndAlso puts the series test first, so the door-model answer is only read for series 4
        ' or 22; OrElse stops at the first true clause. The first and third clauses repeat the
        ' same read under different series IDs.
        bSelected = (wiUniqueVariableName.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV4_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Cambered Top") OrElse (wiUniqueVariableName.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV4_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Round Top") OrElse (wiUniqueVariableName.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV4_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Cambered Top") OrElse (wiUniqueVariableName.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV4_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Round Top")
        If bSelected Then

            sValue = "D"
            'End sValue
            sWrapping = sValue
            ' "D" replaces the table value, so for matching doors the lookup result is discarded.
            Me.AddHistoryLogEntryStandardValueRule(73090, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "D")

        End If

        Return sWrapping

    End Function

    ''' <summary>
    ''' Instruction case 807: always returns the output of the custom routine named
    ''' "GenerateSliderSizeSmartCode", passing it the window's routine attributes.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case807(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then

            ' The routine is selected by its name string, so renaming the custom routine without
            ' changing this text breaks the case.
            sValue = CustomBOMValue("GenerateSliderSizeSmartCode", New CustomBOMValueParam(oAttributes))
            sWrapping = sValue

            ' Logged as a custom function rule under 68788, with the routine name as the detail.
            Me.AddHistoryLogEntryCustomFunctionRule(68788, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "GenerateSliderSizeSmartCode")
        End If

        Return sWrapping

    End Function

    ''' <summary>
    ''' Instruction case 808: returns "F" by default, "G" for the listed garden door models, and "A"
    ''' for auto-awning or hand-crank product types, with later rules taking precedence.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case808(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim sWrapping As String = String.Empty
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oSourceWrapping As MIREVELWrapping = Nothing
        Dim osourcegrilleapp As AGrilleApp = Nothing

        oSourceWrapping = oSourceWindow.ParentWrapping
        osourcegrilleapp = oSourceWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oSourceWindow
        oRule.Wrapping = oSourceWrapping
        oRule.GrilleApp = osourcegrilleapp

        Dim sValue As String = String.Empty
        Dim bSelected As Boolean

        Dim wiUniqueVariableName As New WindowInfo_WNAIV808(oSourceWindow)
        ' The default rule always applies, so this case never returns an empty string.
        If True Then

            sValue = "F"
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryStandardValueRule(68751, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "F")

        End If

        ' Rule 68789 is set on oRule before its door-model reads.
        oRule.SetMainProperties(68789, 0, 808, 0, 0, 0)
        ' The QV2 door-model answer is compared against four models, and OrElse stops reading once
        ' one matches; any other answer leaves "F".
        bSelected = CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV2_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Embossed" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV2_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Flat" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV2_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Cambered Top" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Text, wiUniqueVariableName.QV2_Garden_DoorModelAnswer, RuleSections.SeriesQuestions, "Garden", "Door Model")) = "Round Top"
        If bSelected Then

            sValue = "G"
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryStandardValueRule(68789, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "G")

        End If

        ' Product type is checked last and wins over both letters, so a hand-crank unit with an
        ' Embossed door model returns "A", not "G".
        If wiUniqueVariableName.iPType = ProductTypes.AutoAwning OrElse wiUniqueVariableName.iPType = ProductTypes.HandCrank Then

            sValue = "A"
            'End sValue
            sWrapping = sValue
            Me.AddHistoryLogEntryStandardValueRule(72563, sWrapping, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Lookup, NonCS_BillOfMaterials.BomHistoryTargets.Part, "A")

        End If

        ' Returns "A", "G" or "F" according to the last rule that matched.
        Return sWrapping

    End Function

#End Region

End Class
