' Decides, for several numbered filter cases, whether an assembly instruction is kept (True) or
' filtered out (False) for one window. Each function wraps the source window in its own WindowInfo
' object and tests answers such as the screen option, swing orientation, product type text or
' series ID. Every failed test sets the result to False and calls AddHistoryLogEntryFilterRule
' with that test's own code. Tests never stop early, so one call can write several log entries.
' Custom conditions are computed through CustomCondition only when first needed, and the result is
' stored on the info object through paired CF/CFNotSet properties.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Starts at True and applies every rule in turn, with no early exit. Assemblies 29 and 164
    ''' need condition C1 when Inswing and C2 when Outswing. Assemblies 48 and 165 use the reverse
    ''' pairing. Assemblies 49 and 166 need C3 whatever the orientation. After all of these, any
    ''' product type containing "Sliding" is filtered out. Example: AssemblyID 48, "Outswing" and C1
    ''' False gives False, logged under 55615.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case546(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim mtemsilanan As WeltaRia.AWindow
        Dim returningBool As Boolean = True
        mtemsilanan = SourceWindow
        Dim case546window As New WindowInfo_WNAIE546(mtemsilanan)
        'Bar
        If Not case546window.QV2_Screen_ScreenOptionAnswer = "One Screen" Then
            If Not case546window.QV2_Screen_ScreenOptionAnswer = "Two Screens" Then
                If Not case546window.QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens" Then
                    If Not case546window.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" Then
                        returningBool = False
                        AddHistoryLogEntryFilterRule(44734, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                End If
            End If
        End If
        'Header Singles
        If AssemblyID = 29 Then
            If case546window.QV4_UnitType_SwingOrientationAnswer = "Inswing" Then
                ' Computes the custom condition lazily. CFNotSet marks that CF has not been filled
                ' in yet. On first use, CustomCondition is called with a fresh parameter object
                ' built from the original SourceWindow, and the flag is then cleared so later
                ' blocks on this info object read the stored value. Clearing the flag before
                ' assigning CF would make them read an uncomputed value.
                If case546window.CFNotSet_A11I546C1 Then
                    case546window.CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    case546window.CFNotSet_A11I546C1 = False
                End If
                Dim case546cf As Boolean = case546window.CF_A11I546C1
                ' The empty Then branch keeps the current result. Only a False condition changes
                ' anything: it sets the result to False and logs 55612.
                If case546cf Then
                Else : returningBool = False
                    AddHistoryLogEntryFilterRule(55612, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                End If
            Else
            End If
        Else
            ' Assembly 164 repeats the assembly 29 rule exactly, with the same condition and the
            ' same code 55612. A change to one should be mirrored in the other.
            If AssemblyID = 164 Then
                If case546window.QV4_UnitType_SwingOrientationAnswer = "Inswing" Then
                    If case546window.CFNotSet_A11I546C1 Then
                        case546window.CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        case546window.CFNotSet_A11I546C1 = False
                    End If
                    Dim case546cf As Boolean = case546window.CF_A11I546C1
                    If case546cf Then
                    Else : returningBool = False
                        AddHistoryLogEntryFilterRule(55612, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                Else
                End If
            Else
            End If
        End If
        ' The orientation answer cannot equal both "Inswing" and "Outswing", so at most one of
        ' these two blocks tests a condition per call. If the answer is neither string, both
        ' blocks are skipped and this rule leaves the result unchanged.
        If AssemblyID = 29 Then
            If case546window.QV4_UnitType_SwingOrientationAnswer = "Outswing" Then
                If case546window.CFNotSet_A11I546C2 Then
                    case546window.CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    case546window.CFNotSet_A11I546C2 = False
                End If
                Dim case546cf As Boolean = case546window.CF_A11I546C2
                If case546cf Then
                Else : returningBool = False
                    AddHistoryLogEntryFilterRule(55612, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                End If
            Else
            End If
        Else
            If AssemblyID = 164 Then
                If case546window.QV4_UnitType_SwingOrientationAnswer = "Outswing" Then
                    If case546window.CFNotSet_A11I546C2 Then
                        case546window.CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        case546window.CFNotSet_A11I546C2 = False
                    End If
                    Dim case546cf As Boolean = case546window.CF_A11I546C2
                    If case546cf Then
                    Else : returningBool = False
                        AddHistoryLogEntryFilterRule(55612, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                Else
                End If
            Else
            End If
        End If
        'Header Doubles
        If AssemblyID = 48 Then
            ' The header pairing is reversed here: Inswing requires C2 and Outswing requires C1,
            ' logged under 55615 instead of 55612. AssemblyID cannot be 29 and 48 at once, so C2
            ' is first computed here for these assemblies.
            If case546window.QV4_UnitType_SwingOrientationAnswer = "Inswing" Then
                If case546window.CFNotSet_A11I546C2 Then
                    case546window.CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    case546window.CFNotSet_A11I546C2 = False
                End If
                Dim case546cf As Boolean = case546window.CF_A11I546C2
                If case546cf Then
                Else : returningBool = False
                    AddHistoryLogEntryFilterRule(55615, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                End If
            Else
            End If
        Else
            If AssemblyID = 165 Then
                If case546window.QV4_UnitType_SwingOrientationAnswer = "Inswing" Then
                    If case546window.CFNotSet_A11I546C2 Then
                        case546window.CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        case546window.CFNotSet_A11I546C2 = False
                    End If
                    Dim case546cf As Boolean = case546window.CF_A11I546C2
                    If case546cf Then
                    Else : returningBool = False
                        AddHistoryLogEntryFilterRule(55615, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                Else
                End If
            Else
            End If
        End If
        If AssemblyID = 48 Then
            ' Outswing on assemblies 48 and 165 requires C1. An orientation answer other than the
            ' two tested strings passes this section untouched.
            If case546window.QV4_UnitType_SwingOrientationAnswer = "Outswing" Then
                If case546window.CFNotSet_A11I546C1 Then
                    case546window.CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    case546window.CFNotSet_A11I546C1 = False
                End If
                Dim case546cf As Boolean = case546window.CF_A11I546C1
                If case546cf Then
                Else : returningBool = False
                    AddHistoryLogEntryFilterRule(55615, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                End If
            Else
            End If
        Else
            If AssemblyID = 165 Then
                If case546window.QV4_UnitType_SwingOrientationAnswer = "Outswing" Then
                    If case546window.CFNotSet_A11I546C1 Then
                        case546window.CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        case546window.CFNotSet_A11I546C1 = False
                    End If
                    Dim case546cf As Boolean = case546window.CF_A11I546C1
                    If case546cf Then
                    Else : returningBool = False
                        AddHistoryLogEntryFilterRule(55615, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                Else
                End If
            Else
            End If
        End If
        'Sill Double
        If AssemblyID = 49 Then
            ' No orientation test is made for assemblies 49 and 166. C3 alone decides this rule,
            ' and a False C3 logs 55614.
            If case546window.CFNotSet_A11I546C3 Then
                case546window.CF_A11I546C3 = CustomCondition("A11I546C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                case546window.CFNotSet_A11I546C3 = False
            End If
            Dim case546cf As Boolean = case546window.CF_A11I546C3
            If case546cf Then
            Else : returningBool = False
                AddHistoryLogEntryFilterRule(55614, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
            End If
        Else
            If AssemblyID = 166 Then
                If case546window.CFNotSet_A11I546C3 Then
                    case546window.CF_A11I546C3 = CustomCondition("A11I546C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    case546window.CFNotSet_A11I546C3 = False
                End If
                Dim case546cf As Boolean = case546window.CF_A11I546C3
                If case546cf Then
                Else : returningBool = False
                    AddHistoryLogEntryFilterRule(55614, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                End If
            Else
            End If
        End If
        'New Rule for Sliding Window - Sill Angle = NA
        If Not (String.IsNullOrEmpty(case546window.sPType)) AndAlso (case546window.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) > -1) Then
            'Sliding Window
            returningBool = False
            ' Runs for every AssemblyID and fires after the earlier rules, so it can override a
            ' result that passed them all. The IsNullOrEmpty guard keeps IndexOf from running on a
            ' missing value. The match is a case-insensitive substring test, so "sliding" anywhere
            ' in sPType triggers it. Example: sPType "Tilt SLIDING Unit" gives False, logged under
            ' 66232, in addition to any earlier entries.
            AddHistoryLogEntryFilterRule(66232, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
        End If
        ' Returns False if any rule failed. The log may hold one entry per failed rule from this
        ' single call.
        Return returningBool
    End Function
    ''' <summary>
    ''' Applies only the four-answer screen test. Any other answer, including an empty one, filters
    ''' the instruction out under 73131. AssemblyID and InstructionID are passed through only to the
    ''' log.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case241(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim mtemsilanan As WeltaRia.AWindow
        Dim returningBool As Boolean = True
        mtemsilanan = SourceWindow
        Dim case241window As New WindowInfo_WNAIE241(mtemsilanan)
        ' The order of the four comparisons differs from case 546 but does not change the outcome,
        ' because the instruction is filtered only when all four fail.
        If Not case241window.QV2_Screen_ScreenOptionAnswer = "Two Screens" Then
            If Not case241window.QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens" Then
                If Not case241window.QV2_Screen_ScreenOptionAnswer = "One Screen" Then
                    If Not case241window.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" Then
                        returningBool = False
                        AddHistoryLogEntryFilterRule(73131, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                End If
            End If
        End If

        Return returningBool
    End Function
    ''' <summary>
    ''' Same screen test as case 241, with its own WindowInfo type and log code 42835. There are no
    ''' assembly-specific rules, so every assembly gets the same answer for a given window.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case478(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim mtemsilanan As WeltaRia.AWindow
        Dim returningBool As Boolean = True
        mtemsilanan = SourceWindow
        Dim case478window As New WindowInfo_WNAIE478(mtemsilanan)
        If Not case478window.QV2_Screen_ScreenOptionAnswer = "One Screen" Then
            If Not case478window.QV2_Screen_ScreenOptionAnswer = "Two Screens" Then
                If Not case478window.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" Then
                    If Not case478window.QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens" Then
                        returningBool = False
                        AddHistoryLogEntryFilterRule(42835, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                End If
            End If
        End If

        Return returningBool
    End Function
    ''' <summary>
    ''' Keeps the instruction only when sBasePType contains "Sliding", ignoring case. This is the
    ''' reverse of the sliding rule in case 546, and it reads sBasePType rather than sPType. A null
    ''' or empty base type falls into the Else branch and is filtered out under 69042.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case815(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim mtemsilanan As WeltaRia.AWindow
        Dim returningBool As Boolean = True
        mtemsilanan = SourceWindow
        Dim case815window As New WindowInfo_WNAIE815(mtemsilanan)
        ' The empty Then branch means a sliding base type leaves the result at its initial True.
        If Not (String.IsNullOrEmpty(case815window.sBasePType)) AndAlso (case815window.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) > -1) Then
            'Subbable Sliding Parallel Glider
        Else : returningBool = False
            AddHistoryLogEntryFilterRule(69042, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
        End If
        Return returningBool
    End Function
    ''' <summary>
    ''' Identical logic to case 815, but it builds WindowInfo_WNAIE826 and logs 69044. Keep the two
    ''' in step if the sliding test changes.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case826(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim mtemsilanan As WeltaRia.AWindow
        Dim returningBool As Boolean = True
        mtemsilanan = SourceWindow
        Dim case826window As New WindowInfo_WNAIE826(mtemsilanan)
        If Not (String.IsNullOrEmpty(case826window.sBasePType)) AndAlso (case826window.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) > -1) Then
            'Subbable Sliding Parallel Glider
        Else : returningBool = False
            AddHistoryLogEntryFilterRule(69044, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
        End If
        Return returningBool
    End Function
    ''' <summary>
    ''' Two independent tests, each able to log. First comes the four-answer screen test (74203),
    ''' then the series ID test (74205). Example: series 7 with "One Screen" returns False with one
    ''' entry. Series 7 with an empty screen answer returns False with two entries.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case982(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim mtemsilanan As WeltaRia.AWindow
        Dim returningBool As Boolean = True
        mtemsilanan = SourceWindow
        Dim case982window As New WindowInfo_WNAIE982(mtemsilanan)
        If Not case982window.QV2_Screen_ScreenOptionAnswer = "Two Screens" Then
            If Not case982window.QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens" Then
                If Not case982window.QV2_Screen_ScreenOptionAnswer = "One Screen" Then
                    If Not case982window.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen" Then
                        returningBool = False
                        AddHistoryLogEntryFilterRule(74203, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
                    End If
                End If
            End If
        End If
        ' Keeps the instruction only when iSeriesID is 5 or 21. Any other value, including 0, sets
        ' the result to False even if the screen test passed.
        If Not case982window.iSeriesID = 5 Then
            If Not case982window.iSeriesID = 21 Then
                returningBool = False
                AddHistoryLogEntryFilterRule(74205, returningBool, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.Instruction)
            End If
        End If
        ' The result is True only when both tests passed.
        Return returningBool
    End Function

End Class
