' Decides, one assembly at a time, whether it stays in the bill of materials, with one private
' function per case number that reads a window's answers through a matching WindowInfo_WNAE
' wrapper. Every function starts from keep (True) and runs its checks in a fixed order: first the
' QV2 glass-family answer, then, where present, the QV3 glass-quantity answer. Each check that
' matches flips the result to False and writes its own history entry through the inherited
' AddHistoryLogEntryFilterRule, so one call can log zero, one or two entries. The functions keep
' no fields of their own and share only that logging method.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Excludes the assembly when the family answer is one of three no-glass values or the quantity
    ''' answer is "1" through "5". Example: family "Clear" with quantity "3" skips the first check,
    ''' matches the second, logs 80969 and returns False. Quantity "6" matches neither list, so the
    ''' assembly is kept.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case311(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Keep is the default, so any answer outside both lists, including an empty string, leaves
        ' the assembly in.
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE311(SourceWindow)
            ' Matching is exact string equality joined by OrElse, so the remaining comparisons are
            ' skipped once one hits. In Visual Basic a Nothing string compares equal only to an
            ' empty string, so a Nothing answer never matches here.
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                ' Each check in this file passes the three -1 arguments unchanged, and
                ' FilteringResult is passed after it has been set, so every entry records False.
                AddHistoryLogEntryFilterRule(80909, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            ' This check runs even when the family check has already excluded the assembly. "No
            ' Glass" with quantity "2" therefore logs 80909 and then 80969, in that order, and
            ' still returns False. Quantities are compared as text, so "05" or " 5" do not match
            ' "5".
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "5") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80969, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        ' The result is False if at least one check matched. The return value does not say which
        ' check it was; only the history entries record that.
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Same two checks as Case311, but the quantity list stops at "4". Quantity "5" keeps the
    ''' assembly here, while it excludes it in Case311. The checks log 80910 and 80973.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case310(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE310(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80910, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            ' Each function keeps its own quantity list, so editing this one changes only this
            ' case.
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "4") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80973, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' The quantity list runs from "1" to "3", and the checks log 80911 and 81006. A family answer
    ''' outside the three no-glass values with quantity "4" fires neither check, so True is
    ''' returned.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case309(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE309(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80911, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(81006, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Uses exactly the same lists as Case311 but reads through WindowInfo_WNAE320 and logs 80899
    ''' and 80970. Because of the different numbers, the two cases stay distinguishable in the
    ''' history.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case320(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE320(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80899, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "5") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80970, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' The quantity list runs from "1" to "4", with entries 80900 and 80974.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case318(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE318(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80900, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "4") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80974, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' The quantity list runs from "1" to "3". "Bore No Glass" with quantity "3" fires both checks
    ''' and writes 80901 followed by 81007.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case319(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE319(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80901, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(81007, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Only quantities "1" and "2" exclude the assembly here, so "3" keeps it. The checks log 80902
    ''' and 80998.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case317(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE317(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80902, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80998, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Has only the family check. Any quantity answer, including "1", leaves the assembly in unless
    ''' the family answer is one of the three listed values. Only 80903 can be logged, so a call
    ''' writes at most one entry.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case227(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE227(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80903, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' The quantity check is a single comparison against "1", so "2" keeps the assembly. The checks
    ''' log 80904 and 81014.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case316(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE316(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80904, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(81014, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Uses the same quantity list as Case317 ("1" and "2") but logs 80892 and 80999.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case290(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE290(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80892, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80999, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Like Case316, only quantity "1" excludes the assembly. The checks log 80893 and 81015.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case289(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE289(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80893, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(81015, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Has only the family check, like Case227, and logs 80894 when it matches.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case224(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE224(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80894, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' Has the widest quantity list in this file, "1" to "8". The checks log 80896 and 80958.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case323(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE323(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80896, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            ' Since the comparison is textual, "10" is kept even though as a number it exceeds 8,
            ' and "9" is kept as well.
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "8") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80958, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
    ''' <summary>
    ''' The quantity list runs from "1" to "7". Quantity "8" is excluded in Case323 but kept here.
    ''' The checks log 80897 and 80962.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case322(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilteringResult As Boolean = True
        With SourceWindow
            Dim WND As New WindowInfo_WNAE322(SourceWindow)
            If (WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse WND.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80897, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
            If (WND.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse WND.QV3_DoorPanel_GlassQuantityAnswer = "7") Then
                FilteringResult = False
                AddHistoryLogEntryFilterRule(80962, FilteringResult, AssemblyID, -1, -1, -1, BomHistoryActions.FilterAssemblyOut, BomHistoryTargets.Part)
            End If
        End With
        Return FilteringResult
    End Function
End Class
