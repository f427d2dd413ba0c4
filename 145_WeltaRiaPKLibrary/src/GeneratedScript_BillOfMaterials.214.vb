' Supplies one text value per bill-of-materials instruction case for a window: each private
' function takes the source window, the assembly ID and the instruction ID, and returns a string.
' Twenty-two of the functions return a fixed literal. The other five get a value from the "Current
' Assembly" through GetOtherAssemblyInstructionValue, using a BOMLookupRoutineAttributes built
' from the same window and assembly ID. Every function first reads the window's parent wrapping
' and grille app into a new BOMRule, so the window must not be Nothing. After choosing its value,
' each function records it with one of the class's history-log methods, passing its own log
' number, the value and both IDs, and only then returns it.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case80 returns the text ".375", a decimal with no leading zero, kept as a string so its
    ''' exact formatting reaches the caller. The same literal is passed to the log call twice, once
    ''' as the value and once as the formula text, so changing one without the other makes the
    ''' history disagree with the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case80(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' ReturnValue starts as String.Empty, but the If True branch always runs, so none of the
        ' constant cases can return the empty string.
        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        ' Reading ParentWrapping and Grilleapp dereferences SourceWindow, so a window of Nothing
        ' raises a NullReferenceException here, before any value is chosen or logged; every
        ' function in this class has this precondition.
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        ' The rule is filled from the window and the wrapping and grille app just read from it, so
        ' its three properties always describe one and the same window.
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = ".375"
            ' 5471 is the only number in this log call that is specific to the method. The two -1
            ' arguments and the Set/Formula pair are the same in every function here, including
            ' the lookup cases.
            AddHistoryLogEntryStandardValueRule(5471, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, ".375")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case81 returns "330." with a trailing decimal point. As text this differs from "330", so a
    ''' caller that compares strings rather than parsed numbers treats the two as unequal.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case81(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "330."
            ' The value is assigned before the log call because the log receives ReturnValue; if
            ' the two lines were swapped, the log would record String.Empty instead of "330.".
            AddHistoryLogEntryStandardValueRule(5472, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "330.")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case82 returns "0". Case83, Case107, Case110 and Case111 return the same text, and each of
    ''' them differs from the others only in the number passed first to the log call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case82(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "0"
            AddHistoryLogEntryStandardValueRule(5473, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "0")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case83 produces the same "0" as Case82 but logs it under 5474 rather than 5473, so history
    ''' entries from the two cases carry different numbers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case83(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "0"
            AddHistoryLogEntryStandardValueRule(5474, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "0")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case84 returns "99". Case112 returns the same two characters but logs them under 5542
    ''' instead of 5475.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case84(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "99"
            AddHistoryLogEntryStandardValueRule(5475, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "99")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case63 returns "HOLE" in capitals. That is different text from the "Handle Hole" returned by
    ''' Case64 and Case68, so these are separate values, not spellings of one value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case63(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "HOLE"
            AddHistoryLogEntryStandardValueRule(5452, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "HOLE")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case64 returns "Handle Hole", the same text as Case68. Only the log number differs: 5457
    ''' here, 5453 there. A wording change has to be made in the assignment and in the formula
    ''' argument of both methods to keep values and logs in step.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case64(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "Handle Hole"
            AddHistoryLogEntryStandardValueRule(5457, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "Handle Hole")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case65 returns "4" as text. The log numbers for Case63 through Case68 are 5452, 5457, 5454,
    ''' 5455, 5456 and 5453, which do not follow case order, so find a number by its method rather
    ''' than by counting.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case65(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "4"
            AddHistoryLogEntryStandardValueRule(5454, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "4")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case66 returns the single-digit text "5" and logs it under 5455 with the same formula text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case66(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "5"
            AddHistoryLogEntryStandardValueRule(5455, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "5")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case67 returns "1" and logs it under 5456. The string is not converted, so a caller that
    ''' needs a number must parse it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case67(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "1"
            AddHistoryLogEntryStandardValueRule(5456, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "1")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case68 repeats Case64's "Handle Hole" but logs it under 5453. The two functions must be
    ''' changed together if the text should stay identical.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case68(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "Handle Hole"
            AddHistoryLogEntryStandardValueRule(5453, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "Handle Hole")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case91 returns the bracketed text "[LIWorkOrderNumber]" exactly as written. This method does
    ''' not replace the token with any value, so the brackets and the name reach both the caller and
    ''' the log unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case91(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK140
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "[LIWorkOrderNumber]"
            AddHistoryLogEntryStandardValueRule(5480, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "[LIWorkOrderNumber]")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case98 returns "00", two characters. As a string it is not equal to the "0" returned by
    ''' Case82 and similar cases, even though both read as zero when parsed as numbers; the log
    ''' stores "00" as written.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case98(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "00"
            AddHistoryLogEntryStandardValueRule(5530, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "00")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case99 returns "3" and logs it under 10333, a number outside the 5400–5500 range used by its
    ''' neighbours. That number is passed through as it stands.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case99(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK110
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "3"
            AddHistoryLogEntryStandardValueRule(10333, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "3")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case100 returns a single space, not String.Empty. String.IsNullOrEmpty(" ") is False, so a
    ''' caller that only tests for empty text treats this as a real value; only
    ''' String.IsNullOrWhiteSpace, or a trim, sees it as blank.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case100(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = " "
            AddHistoryLogEntryStandardValueRule(5531, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, " ")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case101 does not use a literal. It returns whatever the current assembly holds for its "Bore
    ''' Backset" instruction, so its result changes with that assembly's data.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case101(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  
        ' SourceWindow
        ' AssemblyID
        ' InstructionID
        Dim SourceLookupAttributes As BOMLookupRoutineAttributes = Nothing
        ' The attributes carry the same SourceWindow and AssemblyID this method received, so the
        ' lookup runs against the caller's window and assembly. InstructionID is not passed to the
        ' lookup and is used only in the log call.
        SourceLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is constant, so the lookup and the log run on every call. No branch leaves
        ' ReturnValue at its initial String.Empty unless the lookup itself returns that.
        If True Then
            ' The lookup result is returned as it comes back, including an empty string. If the
            ' lookup throws, the log call below is never reached, so no history entry exists for a
            ' failed call.
            ReturnValue = GetOtherAssemblyInstructionValue(SourceLookupAttributes, "Current Assembly", "Bore Backset")
            ' This log variant records the function name and both arguments as separate strings
            ' instead of one formula literal. They are written out by hand, so if the lookup
            ' arguments change, these strings must change with them or the history will name a
            ' different source.
            Me.AddHistoryLogEntryVirtualFunctionRule(5532, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "Get Other Assembly Instruction Value", "Current Assembly", "Bore Backset")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case102 looks up "Dead Bolt Offset" in the current assembly and logs it under 10400. Case106
    ''' makes the same lookup under a different log number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case102(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  
        ' SourceWindow
        ' AssemblyID
        ' InstructionID
        Dim SourceLookupAttributes As BOMLookupRoutineAttributes = Nothing
        ' The attributes are created fresh on each call, so no lookup state is shared between this
        ' call and any other.
        SourceLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ' The source name "Current Assembly" and the instruction name are exact strings shared
            ' with the log call below, so both places must use the same spelling.
            ReturnValue = GetOtherAssemblyInstructionValue(SourceLookupAttributes, "Current Assembly", "Dead Bolt Offset")
            Me.AddHistoryLogEntryVirtualFunctionRule(10400, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "Get Other Assembly Instruction Value", "Current Assembly", "Dead Bolt Offset")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case103 looks up "Dead Bolt", a different instruction name from Case102's "Dead Bolt
    ''' Offset". Because names are matched as whole strings, the shorter name is not a prefix of the
    ''' longer one.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case103(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  
        ' SourceWindow
        ' AssemblyID
        ' InstructionID
        Dim SourceLookupAttributes As BOMLookupRoutineAttributes = Nothing
        SourceLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ReturnValue = GetOtherAssemblyInstructionValue(SourceLookupAttributes, "Current Assembly", "Dead Bolt")
            ' 5533 is the log number for this lookup. The value logged is the lookup result, not a
            ' fixed formula.
            Me.AddHistoryLogEntryVirtualFunctionRule(5533, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "Get Other Assembly Instruction Value", "Current Assembly", "Dead Bolt")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case104 returns a single space, like Case100, and logs it under 5534. A caller that checks
    ''' IsNullOrEmpty treats this space as present.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case104(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = " "
            AddHistoryLogEntryStandardValueRule(5534, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, " ")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case105 makes the same "Bore Backset" lookup as Case101 against the same window and
    ''' assembly, but logs it under 58543 instead of 5532. For equal inputs the two return whatever
    ''' the lookup gives at the time of each call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case105(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  
        ' SourceWindow
        ' AssemblyID
        ' InstructionID
        Dim SourceLookupAttributes As BOMLookupRoutineAttributes = Nothing
        ' The lookup attributes are built from SourceWindow itself, not from _Window, but both
        ' refer to the same object because _Window was assigned from SourceWindow above.
        SourceLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ReturnValue = GetOtherAssemblyInstructionValue(SourceLookupAttributes, "Current Assembly", "Bore Backset")
            Me.AddHistoryLogEntryVirtualFunctionRule(58543, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "Get Other Assembly Instruction Value", "Current Assembly", "Bore Backset")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case106 repeats Case102's "Dead Bolt Offset" lookup and logs it under 58544 instead of
    ''' 10400.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case106(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  
        ' SourceWindow
        ' AssemblyID
        ' InstructionID
        Dim SourceLookupAttributes As BOMLookupRoutineAttributes = Nothing
        SourceLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then
            ReturnValue = GetOtherAssemblyInstructionValue(SourceLookupAttributes, "Current Assembly", "Dead Bolt Offset")
            ' The function name and arguments written here must match the call above by hand;
            ' nothing in the code connects the two.
            Me.AddHistoryLogEntryVirtualFunctionRule(58544, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "Get Other Assembly Instruction Value", "Current Assembly", "Dead Bolt Offset")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case107 returns "0" and logs it under 5537, as Case82, Case83, Case110 and Case111 do under
    ''' their own numbers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case107(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "0"
            AddHistoryLogEntryStandardValueRule(5537, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "0")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case108 returns ".375", the same text as Case80, and logs it under 5538 instead of 5471.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case108(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = ".375"
            AddHistoryLogEntryStandardValueRule(5538, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, ".375")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case109 returns "230.", with the same trailing point as Case81's "330."; text comparison
    ''' keeps the point, so "230." and "230" differ.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case109(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "230."
            AddHistoryLogEntryStandardValueRule(5539, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "230.")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case110 returns "0" under log number 5540. The text is the single character zero, not "00"
    ''' as in Case98.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case110(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "0"
            AddHistoryLogEntryStandardValueRule(5540, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "0")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case111 returns "0" under log number 5541, the same value as Case110 under the next number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case111(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "0"
            AddHistoryLogEntryStandardValueRule(5541, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "0")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Case112 returns "99" under 5542, matching Case84's value. Together with Case107–Case111 it
    ''' forms a sequence of constant cases whose log numbers run from 5537 to 5542 in case order.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case112(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ReturnValue As String = String.Empty
        'PK130_Int1 ()
        Dim _Window As AWindow = SourceWindow
        Dim _Wrapping As MIREVELWrapping = Nothing
        Dim _GrilleApp As AGrilleApp = Nothing
        _Wrapping = _Window.ParentWrapping
        _GrilleApp = _Window.Grilleapp
        Dim lRule As BOMRule = New BOMRule
        lRule.Window = _Window
        lRule.Wrapping = _Wrapping
        lRule.GrilleApp = _GrilleApp
        ' Parameters that may need to be assigned values if this rule is being used.  

        If True Then
            ReturnValue = "99"
            AddHistoryLogEntryStandardValueRule(5542, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Formula, "99")
        End If

        Return ReturnValue

    End Function

End Class
