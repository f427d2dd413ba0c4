' Works out part-ID strings for window bill-of-materials parts, with one function per part case.
' Each public case entry takes the source window and reads its parent wrapping and grille app into
' a new BOMRule. It then builds a per-case WindowInfo snapshot and assembles the ID from fixed
' text segments, choosing them by series ID or by question answers read through
' CSRuleVariableValue. Some cases delegate to rule helpers that take the running string as rc and
' return the updated string. Each assignment or append is followed by a history-log call carrying
' a rule number, the running value and the segment. Later assignments in a function overwrite
' earlier ones, so statement order decides which segment wins.
Option Explicit On

Imports System
Imports System.Data
Imports WeltaRia
Imports WeltaRia.Application
Imports WeltaRia.Constants
Imports WeltaRia.DBIProxy
Imports WeltaRia.DemoScripts
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WindowStuff_WNPC488"


#Region "R88678"

    ''' <summary>
    ''' Chooses between two rule helpers for case 488. The two series tests are exact complements,
    ''' so exactly one helper runs. Series 21, 22, 23 and 24 go to R88681 and every other series
    ''' goes to R88680; for example, iSeriesID 22 takes the R88681 path.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case488_R88678(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC488) As String
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then rc = GetWindowPartIDValue_Case488_R88680(AssemblyID, PartID, rc, oRule, winProps)
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then rc = GetWindowPartIDValue_Case488_R88681(AssemblyID, PartID, rc, oRule, winProps)
        Return rc
    End Function

    ''' <summary>
    ''' Ignores the incoming rc and always returns the fixed value. The value is logged under rule
    ''' number 88679.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case488_R88680(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC488) As String
        Dim sValue As String = String.Empty
        If True Then
            sValue = "AH__WVAPS5"
            rc = sValue
            ' The 1 passed here appears on lines that replace the value, while lines that append
            ' pass 6.
            AddHistoryLogEntryStandardValueRule(88679, rc, AssemblyID, -1, PartID, -1, 1, 5, "AH__WVAPS5")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Picks one of two part IDs from the jamb width answer. The two conditions are complements, so
    ''' exactly one assignment runs and the incoming rc is always replaced.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case488_R88681(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC488) As String
        Dim sValue As String = String.Empty
        ' SetMainProperties is called with the same rule number that the following history entry
        ' logs. This keeps each check and its log entry paired under one rule.
        oRule.SetMainProperties(88676, Constants.eHardcodedBy.NotSet_, eRuleCategory.None, 488, eBomRank.Primary, eHeaderOfParentBom.NotSet)
        ' The doubled quote inside the literal is VB's escape, so the compared text ends in a
        ' single inch mark. The answer is read again for each comparison, and OrElse skips the
        ' second read when the first one matches. A width of 6 5/8 inches gives AH__WVAPS5-2.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", 1, winProps.QV6_Frame_JambWidthAnswer, RuleSections.none, "Frame", "Jamb Width")) = "5 3/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", 1, winProps.QV6_Frame_JambWidthAnswer, RuleSections.none, "Frame", "Jamb Width")) = "6 5/8""" Then
            sValue = "AH__WVAPS5-2"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(88676, rc, AssemblyID, -1, PartID, -1, 1, 5, "AH__WVAPS5-2")
        End If
        oRule.SetMainProperties(88538, Constants.eHardcodedBy.NotSet_, eRuleCategory.None, 488, eBomRank.Primary, eHeaderOfParentBom.NotSet)
        ' This is the negation of the earlier test. Any width other than the two listed, such as 4
        ' 9/16 inches, gives AH__WVAPS7.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", 1, winProps.QV6_Frame_JambWidthAnswer, RuleSections.none, "Frame", "Jamb Width")) <> "5 3/8""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", 1, winProps.QV6_Frame_JambWidthAnswer, RuleSections.none, "Frame", "Jamb Width")) <> "6 5/8""" Then
            sValue = "AH__WVAPS7"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(88538, rc, AssemblyID, -1, PartID, -1, 1, 5, "AH__WVAPS7")
        End If
        Return rc
    End Function


#End Region


#End Region


#Region "WindowStuff_WNPC489"

    ''' <summary>
    ''' Builds a series prefix and then appends a fixed suffix. Series 4, 5, 21 and 22 give "R---",
    ''' series 2, 19, 6, 23 and 24 give "B---", and any other series leaves the prefix empty. For
    ''' example, series 19 returns "B---W#DPSCNL" and series 1 returns just "W#DPSCNL".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case489(ByVal SourceWindow As WeltaRia.AWindow, _
   ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rg As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim grilleapp As WeltaRia.AGrilleApp
        Dim PartID_Value As String = String.Empty

        oWin = SourceWindow
        oWrap = Nothing
        grilleapp = Nothing
        ' SourceWindow is dereferenced here, so the caller must pass a window that is not Nothing.
        oWrap = oWin.ParentWrapping
        grilleapp = oWin.Grilleapp
        'Get our rule object
        rg = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        rg.Window = oWin
        rg.Wrapping = oWrap
        rg.GrilleApp = grilleapp

        Dim sValue As String = String.Empty

        Dim winProps As New WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC489(oWin)
        ' The two series sets share no values, so at most one prefix is assigned.
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21 Then
            sValue = "R---"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(69385, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "R---")
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            sValue = "B---"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(69391, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "B---")
        End If
        If True Then
            sValue = "W#DPSCNL"
            ' The suffix is appended with & rather than assigned, so it keeps whichever prefix was
            ' set above, including an empty one.
            PartID_Value = PartID_Value & sValue
            AddHistoryLogEntryStandardValueRule(85536, PartID_Value, AssemblyID, -1, PartID, -1, 6, 5, "W#DPSCNL")
        End If
        Return PartID_Value

    End Function

    ''' <summary>
    ''' Follows the same layout as case 489 but ends with the "R" suffix and logs different rule
    ''' numbers. For example, series 4 returns "R---W#DPSCNR" and series 6 returns "B---W#DPSCNR".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case490(ByVal SourceWindow As WeltaRia.AWindow, _
   ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rg As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim grilleapp As WeltaRia.AGrilleApp
        Dim PartID_Value As String = String.Empty

        oWin = SourceWindow
        oWrap = Nothing
        grilleapp = Nothing
        oWrap = oWin.ParentWrapping
        grilleapp = oWin.Grilleapp
        'Get our rule object
        rg = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        rg.Window = oWin
        rg.Wrapping = oWrap
        rg.GrilleApp = grilleapp

        Dim sValue As String = String.Empty

        Dim winProps As New WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC490(oWin)
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21 Then
            sValue = "R---"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(69386, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "R---")
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            sValue = "B---"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(69392, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "B---")
        End If
        If True Then
            sValue = "W#DPSCNR"
            PartID_Value = PartID_Value & sValue
            AddHistoryLogEntryStandardValueRule(85537, PartID_Value, AssemblyID, -1, PartID, -1, 6, 5, "W#DPSCNR")
        End If
        Return PartID_Value

    End Function

    ''' <summary>
    ''' Starts every window with "R---" and switches to "B---" only for series 2, 19, 6, 23 and 24,
    ''' because the second assignment overwrites the first. For example, series 23 returns
    ''' "B---W#DPSFX" and series 4 returns "R---W#DPSFX".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case491(ByVal SourceWindow As WeltaRia.AWindow, _
                   ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rg As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim grilleapp As WeltaRia.AGrilleApp
        Dim PartID_Value As String = String.Empty

        oWin = SourceWindow
        oWrap = Nothing
        grilleapp = Nothing
        oWrap = oWin.ParentWrapping
        grilleapp = oWin.Grilleapp
        'Get our rule object
        rg = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        rg.Window = oWin
        rg.Wrapping = oWrap
        rg.GrilleApp = grilleapp

        Dim sValue As String = String.Empty

        Dim winProps As New WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC491(oWin)
        If True Then
            sValue = "R---"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(69395, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "R---")
        End If
        ' This assignment must stay after the unconditional "R---" assignment, or the "B---"
        ' series would lose their prefix.
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            sValue = "B---"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(69396, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "B---")
        End If
        If True Then
            sValue = "W#DPSFX"
            PartID_Value = PartID_Value & sValue
            AddHistoryLogEntryStandardValueRule(85542, PartID_Value, AssemblyID, -1, PartID, -1, 6, 5, "W#DPSFX")
        End If
        Return PartID_Value

    End Function


    ''' <summary>
    ''' Starts from a fixed base and appends a colour suffix chosen by the exact footlock answer.
    ''' "Footlock" gives "AFOOTLOCK-WH" and "Footlock Black" gives "AFOOTLOCK-BK". Any other answer,
    ''' including an empty one, returns the bare "AFOOTLOCK".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case492(ByVal SourceWindow As WeltaRia.AWindow, _
                           ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rg As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim grilleapp As WeltaRia.AGrilleApp
        Dim PartID_Value As String = String.Empty

        oWin = SourceWindow
        oWrap = Nothing
        grilleapp = Nothing
        oWrap = oWin.ParentWrapping
        grilleapp = oWin.Grilleapp
        'Get our rule object
        rg = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        rg.Window = oWin
        rg.Wrapping = oWrap
        rg.GrilleApp = grilleapp

        Dim sValue As String = String.Empty

        Dim winProps As New WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC492(oWin)
        If True Then
            sValue = "AFOOTLOCK"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(69469, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "AFOOTLOCK")
        End If
        'Get Footlock for QV2_Hardware_FootlockAnswer
        rg.SetMainProperties(90607, Constants.eHardcodedBy.NotSet_, eRuleCategory.None, 492, eBomRank.Primary, eHeaderOfParentBom.NotSet)
        ' The test uses full string equality, so "Footlock Black" does not match this branch, and
        ' the two suffixes can never both be appended.
        If CSRuleVariableValue(rg, New RuleVariable("QV2_Hardware_FootlockAnswer", 1, winProps.QV2_Hardware_FootlockAnswer, RuleSections.none, "Hardware", "Footlock")) = "Footlock" Then
            sValue = "-WH"
            PartID_Value = PartID_Value & sValue
            AddHistoryLogEntryStandardValueRule(90607, PartID_Value, AssemblyID, -1, PartID, -1, 6, 5, "-WH")
        End If

        'Get Footlock Black for QV2_Hardware_FootlockAnswer
        rg.SetMainProperties(90608, Constants.eHardcodedBy.NotSet_, eRuleCategory.None, 492, eBomRank.Primary, eHeaderOfParentBom.NotSet)
        ' Rule properties are reset to 90608 before this read, so this check and its log entry
        ' carry a different rule number from the check above.
        If CSRuleVariableValue(rg, New RuleVariable("QV2_Hardware_FootlockAnswer", 1, winProps.QV2_Hardware_FootlockAnswer, RuleSections.none, "Hardware", "Footlock")) = "Footlock Black" Then
            sValue = "-BK"
            PartID_Value = PartID_Value & sValue
            AddHistoryLogEntryStandardValueRule(90608, PartID_Value, AssemblyID, -1, PartID, -1, 6, 5, "-BK")
        End If

        Return PartID_Value

    End Function
#End Region


#Region "WindowStuff_WNPC482"

    ''' <summary>
    ''' Dispatches on series to one of two helpers that differ only in the prefix and the rule
    ''' numbers. Series 5, 4, 2 and 19 use R88733 ("RH__" prefix), and series 21 to 24 use R88734
    ''' ("AH__" prefix). The sets are disjoint, and any other series gets no helper call and returns
    ''' an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case482(ByVal SourceWindow As WeltaRia.AWindow, _
           ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rg As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim grilleapp As WeltaRia.AGrilleApp
        Dim PartID_Value As String = String.Empty

        oWin = SourceWindow
        oWrap = Nothing
        grilleapp = Nothing
        oWrap = oWin.ParentWrapping
        grilleapp = oWin.Grilleapp
        'Get our rule object
        rg = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        rg.Window = oWin
        rg.Wrapping = oWrap
        rg.GrilleApp = grilleapp

        Dim winProps As New WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC482(oWin)
        ' PartID_Value is still empty when it is passed in, and the helper replaces it with its
        ' own prefix.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 Then PartID_Value = GetWindowPartIDValue_Case482_R88733(AssemblyID, PartID, PartID_Value, rg, winProps)
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then PartID_Value = GetWindowPartIDValue_Case482_R88734(AssemblyID, PartID, PartID_Value, rg, winProps)
        Return PartID_Value

    End Function


    ''' <summary>
    ''' Builds prefix + colour code + suffix in three steps, logging the running value after each
    ''' one. For example, if the base colour lookup returned "X", the result would be "RH__XVTTR". A
    ''' lookup result that is empty or Nothing concatenates as empty text, leaving "RH__VTTR".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case482_R88733(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC482) As String
        Dim sPVCColorCodeValue As String
        Dim sValue As String = String.Empty
        sPVCColorCodeValue = ""
        If True Then
            sValue = "RH__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69223, rc, AssemblyID, -1, PartID, -1, 1, 5, "RH__")

            ' Rule and lookup properties are set before the answer is read so that the read and
            ' the lookup-table log entry below share rule number 69224.
            oRule.SetMainProperties(69224, Constants.eHardcodedBy.NotSet_, eRuleCategory.None, 482, eBomRank.Primary, eHeaderOfParentBom.NotSet)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The base colour answer read here is the key passed to LookupAttribute on the next
            ' line.
            sPVCColorCodeValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", 1, winProps.QV2_BaseColor_BaseColorAnswer, 1, "Base Color", "Base Color"))
            ' The "450" passed here matches the 450 given to SetLookupProperties above.
            sValue = DataAccess.LookupAttribute(sPVCColorCodeValue, String.Empty, String.Empty, "450")
            rc = rc & sValue
            ' This step is logged with the lookup-table variant rather than the standard-value
            ' one. It passes the lookup name instead of the appended segment.
            AddHistoryLogEntryLookupTableRule(69224, rc, AssemblyID, -1, PartID, -1, 6, 5, "Slider PVC Base Color Code")

            sValue = "VTTR"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(69225, rc, AssemblyID, -1, PartID, -1, 6, 5, "VTTR")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Mirrors R88733 for series 21 to 24, with an "AH__" prefix and rule numbers 88735 to 88737.
    ''' For example, a lookup result of "X" would give "AH__XVTTR".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case482_R88734(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC482) As String
        Dim sPVCColorCodeValue As String
        Dim sValue As String = String.Empty
        sPVCColorCodeValue = ""
        If True Then
            sValue = "AH__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(88735, rc, AssemblyID, -1, PartID, -1, 1, 5, "AH__")

            ' Setting the rule and lookup properties first ties the base colour read and its log
            ' entry to rule 88736.
            oRule.SetMainProperties(88736, Constants.eHardcodedBy.NotSet_, eRuleCategory.None, 482, eBomRank.Primary, eHeaderOfParentBom.NotSet)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sPVCColorCodeValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", 1, winProps.QV2_BaseColor_BaseColorAnswer, 1, "Base Color", "Base Color"))
            sValue = DataAccess.LookupAttribute(sPVCColorCodeValue, String.Empty, String.Empty, "450")
            rc = rc & sValue
            AddHistoryLogEntryLookupTableRule(88736, rc, AssemblyID, -1, PartID, -1, 6, 5, "Slider PVC Base Color Code")

            sValue = "VTTR"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(88737, rc, AssemblyID, -1, PartID, -1, 6, 5, "VTTR")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Returns the same fixed part ID for every window. No WindowInfo is built and no answer is
    ''' read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case483(ByVal SourceWindow As WeltaRia.AWindow, _
           ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rg As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim grilleapp As WeltaRia.AGrilleApp
        Dim PartID_Value As String = String.Empty

        oWin = SourceWindow
        oWrap = Nothing
        grilleapp = Nothing
        oWrap = oWin.ParentWrapping
        grilleapp = oWin.Grilleapp
        'Get our rule object
        rg = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        rg.Window = oWin
        rg.Wrapping = oWrap
        rg.GrilleApp = grilleapp

        Dim sValue As String = String.Empty

        If True Then
            sValue = "AHF8419270GR"
            PartID_Value = sValue
            AddHistoryLogEntryStandardValueRule(88235, PartID_Value, AssemblyID, -1, PartID, -1, 1, 5, "AHF8419270GR")
        End If
        Return PartID_Value

    End Function


    ''' <summary>
    ''' Sends each window to exactly one of three helpers, each starting from an empty string.
    ''' Series 1 goes to R85838, series 21 to 24 go to R88467, and every other series goes to
    ''' R85836.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case486(ByVal SourceWindow As WeltaRia.AWindow, _
   ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rg As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim grilleapp As WeltaRia.AGrilleApp
        Dim PartID_Value As String = String.Empty

        oWin = SourceWindow
        oWrap = Nothing
        grilleapp = Nothing
        oWrap = oWin.ParentWrapping
        grilleapp = oWin.Grilleapp
        'Get our rule object
        rg = New WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule
        rg.Window = oWin
        rg.Wrapping = oWrap
        rg.GrilleApp = grilleapp

        Dim winProps As New WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPC486(oWin)
        ' This test excludes series 1 and 21 to 24, which makes it the complement of the two tests
        ' below. Adding a series to either of those lines also requires excluding it here, or both
        ' helpers would run and the later one would overwrite the result.
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then PartID_Value = GetWindowPartIDValue_Case486_R85836(AssemblyID, PartID, PartID_Value, rg, winProps)
        If winProps.iSeriesID = 1 Then PartID_Value = GetWindowPartIDValue_Case486_R85838(AssemblyID, PartID, PartID_Value, rg, winProps)
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then PartID_Value = GetWindowPartIDValue_Case486_R88467(AssemblyID, PartID, PartID_Value, rg, winProps)
        Return PartID_Value

    End Function


#End Region


End Class
