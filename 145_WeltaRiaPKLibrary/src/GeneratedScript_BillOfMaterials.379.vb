' Builds bill-of-materials part-number strings, one private function per numbered case, from a
' window, an assembly ID and a part ID. All of these functions first set their return value to an
' empty string. Most then set a base literal and append segments. The segments are chosen by
' comparing question answers, the assembly ID or the series ID against fixed literals. Question
' answers are read through CSRuleVariableValue with a BOMRule bound to the window, its parent
' wrapping and its grille app, and SetMainProperties is called with a rule ID just before each
' such test. After every set or append, a history entry is logged with that rule ID and the
' running value, so the log traces how the final number was assembled.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Case 599 - Glass Guide"
    ''' <summary>
    ''' Returns "L---GFBTG-7" for assemblies 126 or 129 and "L---GFBRG" for assemblies 127 or 128,
    ''' but only when the window's series ID is 18; any other combination returns an empty string.
    ''' Example: AssemblyID 128 on series 18 fails the first test, and the second block sets
    ''' "L---GFBRG".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case599(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Assigning to the function name sets the value returned at End Function; starting from
        ' String.Empty makes a case with no matching condition return an empty string rather than
        ' Nothing.
        GetWindowPartIDValue_Case599 = String.Empty

        ' SourceWindow must not be Nothing, because its ParentWrapping and Grilleapp are read at
        ' once and the member access would throw.
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        ' The same window, wrapping and grille app setup opens every case function in this class;
        ' where a case tests question answers, this oBOMRule is the object passed to
        ' CSRuleVariableValue.
        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        ' iSeriesID is read from this per-window object, which is built once and then read by both
        ' tests below.
        Dim oWindowInfo_WNPC599 As New WindowInfo_WNPC599(oWindow)

        ' AssemblyID holds a single value, so at most one of the two blocks can match and the
        ' result is never built from both literals.
        If ((AssemblyID = 126) AndAlso (oWindowInfo_WNPC599.iSeriesID = 18)) _
        OrElse ((AssemblyID = 129) AndAlso (oWindowInfo_WNPC599.iSeriesID = 18)) _
        Then

            strIntermediateValue = "L---GFBTG-7"

            GetWindowPartIDValue_Case599 = strIntermediateValue

            ' The history entry receives the rule ID, the value just produced, the assembly and
            ' part IDs, a Create action and the literal applied, so the log shows both the cause
            ' and the result.
            AddHistoryLogEntryStandardValueRule(84507, GetWindowPartIDValue_Case599, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "L---GFBTG-7")
        End If
        ' This block also uses plain assignment; because it is exclusive with the first block, it
        ' can never overwrite a value set there.
        If ((AssemblyID = 127) AndAlso (oWindowInfo_WNPC599.iSeriesID = 18)) _
OrElse ((AssemblyID = 128) AndAlso (oWindowInfo_WNPC599.iSeriesID = 18)) _
 Then

            strIntermediateValue = "L---GFBRG"

            GetWindowPartIDValue_Case599 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84508, GetWindowPartIDValue_Case599, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "L---GFBRG")
        End If

    End Function
#End Region

#Region "Case 600 - Inv_Project_Glass_Scrap"
    ''' <summary>
    ''' Returns the fixed value "inv_PROJECT_GLASS_SCRAP" for any window and assembly, and logs it
    ''' as a Create action.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case600(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case600 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        ' If True always holds, so this block runs on every call.
        If True _
        Then

            strIntermediateValue = "inv_PROJECT_GLASS_SCRAP"

            GetWindowPartIDValue_Case600 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84878, GetWindowPartIDValue_Case600, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "inv_PROJECT_GLASS_SCRAP")
        End If

    End Function
#End Region

#Region "Case 601 - 25192"
    ''' <summary>
    ''' Unconditionally returns "A---WVSBSC"; AssemblyID and PartID are used only for the history
    ''' entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case601(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case601 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        If True _
        Then

            strIntermediateValue = "A---WVSBSC"

            GetWindowPartIDValue_Case601 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85142, GetWindowPartIDValue_Case601, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "A---WVSBSC")
        End If

    End Function
#End Region

#Region "Case 604 - ASCREWSBSC"
    ''' <summary>
    ''' Unconditionally returns "ASCREWSBSC"; only the rule ID and literal differ from case 601.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case604(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case604 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        If True _
        Then

            strIntermediateValue = "ASCREWSBSC"

            GetWindowPartIDValue_Case604 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85143, GetWindowPartIDValue_Case604, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "ASCREWSBSC")
        End If

    End Function
#End Region

#Region "Case 605 - ...."
    ''' <summary>
    ''' Assembles the part number in a fixed order: "PULLBAR-", a style segment, the pull bar length
    ''' from a window question, a dash, and a color code. Example: a Round Pull Bar whose length
    ''' lookup yields "36", in Matte Black, gives "PULLBAR-ROUND-36-MB".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case605(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case605 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        ' Supplies the pull bar style and color answers that are tested below.
        Dim oWindowInfo_WNPC605 As New WindowInfo_WNPC605(oWindow)


        ' Built from the window and assembly; it is used only by the length read further down.
        Dim oBOMLookupRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        If True _
        Then

            ' The base is set with =, so every later step must use &= to keep it.
            strIntermediateValue = "PULLBAR-"

            GetWindowPartIDValue_Case605 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85284, GetWindowPartIDValue_Case605, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "PULLBAR-")
        End If


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(85325, 0, 0, 605, 0, 0)
        ' The SetMainProperties call just above receives the same rule ID, 85325, that the history
        ' entry below records. Styles are matched by exact string; an answer other than "Flat Pull
        ' Bar" or "Round Pull Bar" appends no style segment, so "PULLBAR-" runs straight into the
        ' length.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Hardware_PullBarStyleAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC605.QV2_Hardware_PullBarStyleAnswer, RuleSections.Hardware, "Hardware", "Pull Bar Style")) = "Flat Pull Bar" _
        Then

            strIntermediateValue = "CONTEMPORARY-"

            ' &= appends to the running function value; using = here would discard "PULLBAR-".
            GetWindowPartIDValue_Case605 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85325, GetWindowPartIDValue_Case605, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "CONTEMPORARY-")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(85326, 0, 0, 605, 0, 0)
        ' This test compares against a different literal from the flat test, so when both calls
        ' yield the same answer, at most one style segment is appended.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Hardware_PullBarStyleAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC605.QV2_Hardware_PullBarStyleAnswer, RuleSections.Hardware, "Hardware", "Pull Bar Style")) = "Round Pull Bar" _
        Then

            strIntermediateValue = "ROUND-"

            GetWindowPartIDValue_Case605 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85326, GetWindowPartIDValue_Case605, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "ROUND-")
        End If
        'End Logical Tree - SetMainProperties


        If True _
        Then

            ' No answer test guards this step, so the length is always appended, in whatever
            ' string form GetWindowQuestionCurrentFloatValue returns for the Hardware / Pull Bar
            ' Length question.
            strIntermediateValue = GetWindowQuestionCurrentFloatValue(oBOMLookupRoutineAttributes, "Hardware", "Pull Bar Length")

            GetWindowPartIDValue_Case605 &= strIntermediateValue

            ' Logged as a virtual function rule, which records the function name and question
            ' names instead of a literal value.
            AddHistoryLogEntryVirtualFunctionRule(85327, GetWindowPartIDValue_Case605, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "Get Question Float Value (Window)", "Hardware", "Pull Bar Length")


            ' The dash is appended even when both color tests below fail, and in that case the
            ' part number ends in "-".
            strIntermediateValue = "-"

            GetWindowPartIDValue_Case605 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85328, GetWindowPartIDValue_Case605, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "-")
        End If

        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(85329, 0, 0, 605, 0, 0)
        ' The color code follows the dash; only the answers "Stainless Steel" and "Matte Black"
        ' produce a code, and they are exclusive in the same way as the style pair.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Hardware_PullBarColorAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC605.QV3_Hardware_PullBarColorAnswer, RuleSections.Hardware, "Hardware", "Pull Bar Color")) = "Stainless Steel" _
        Then

            strIntermediateValue = "SS"

            GetWindowPartIDValue_Case605 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85329, GetWindowPartIDValue_Case605, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "SS")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(85330, 0, 0, 605, 0, 0)
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Hardware_PullBarColorAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC605.QV3_Hardware_PullBarColorAnswer, RuleSections.Hardware, "Hardware", "Pull Bar Color")) = "Matte Black" _
        Then

            strIntermediateValue = "MB"

            GetWindowPartIDValue_Case605 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85330, GetWindowPartIDValue_Case605, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "MB")
        End If
        'End Logical Tree - SetMainProperties

    End Function
#End Region

#Region "Case 593 - Cut Panel Handle"
    ''' <summary>
    ''' Starts from "L---GCSTPSIL" and appends one of "-4", "-3" or "-2" based on the Cut Panel
    ''' Handle and Sash Lock answers. If each question yields the same answer on every call, the
    ''' three tests cover all combinations without overlap, so exactly one suffix is appended.
    ''' Example: Handle Cut with Sash Lock gives "L---GCSTPSIL-3", and Handle Cut without Sash Lock
    ''' gives "L---GCSTPSIL-2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case593(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case593 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        Dim oWindowInfo_WNPC593 As New WindowInfo_WNPC593(oWindow)


        If True _
        Then

            strIntermediateValue = "L---GCSTPSIL"

            GetWindowPartIDValue_Case593 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(83816, GetWindowPartIDValue_Case593, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "L---GCSTPSIL")
        End If

        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84341, 0, 0, 593, 0, 0)
        ' Because this test uses <>, any handle answer other than exactly "Handle Cut", including
        ' an empty one, takes "-4" whatever the sash lock answer is.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Hardware_CutPanelHandleAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC593.QV2_Hardware_CutPanelHandleAnswer, RuleSections.Hardware, "Hardware", "Cut Panel Handle")) <> "Handle Cut" _
        Then

            strIntermediateValue = "-4"

            GetWindowPartIDValue_Case593 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84341, GetWindowPartIDValue_Case593, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "-4")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84342, 0, 0, 593, 0, 0)
        ' Requires Handle Cut; together with the next test, it splits the Handle Cut case on
        ' whether the sash lock answer is exactly "Sash Lock".
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Hardware_SashLockAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC593.QV3_Hardware_SashLockAnswer, RuleSections.Hardware, "Hardware", "Sash Lock")) = "Sash Lock" _
        AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Hardware_CutPanelHandleAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC593.QV2_Hardware_CutPanelHandleAnswer, RuleSections.Hardware, "Hardware", "Cut Panel Handle")) = "Handle Cut" _
        Then

            strIntermediateValue = "-3"

            GetWindowPartIDValue_Case593 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84342, GetWindowPartIDValue_Case593, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "-3")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84343, 0, 0, 593, 0, 0)
        ' The <> on the sash lock answer makes this test the complement of the previous one within
        ' the Handle Cut case.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Hardware_SashLockAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC593.QV3_Hardware_SashLockAnswer, RuleSections.Hardware, "Hardware", "Sash Lock")) <> "Sash Lock" _
        AndAlso CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Hardware_CutPanelHandleAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC593.QV2_Hardware_CutPanelHandleAnswer, RuleSections.Hardware, "Hardware", "Cut Panel Handle")) = "Handle Cut" _
        Then

            strIntermediateValue = "-2"

            GetWindowPartIDValue_Case593 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84343, GetWindowPartIDValue_Case593, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "-2")
        End If
        'End Logical Tree - SetMainProperties

    End Function
#End Region

#Region "Case 594 - InteriorTrim_PTO"
    ''' <summary>
    ''' Unconditionally returns the fixed value "InteriorTrim_PTO".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case594(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case594 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        If True _
        Then

            strIntermediateValue = "InteriorTrim_PTO"

            GetWindowPartIDValue_Case594 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84009, GetWindowPartIDValue_Case594, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "InteriorTrim_PTO")
        End If

    End Function
#End Region

#Region "Case 595 - AP_AV_slider_alum"
    ''' <summary>
    ''' Builds "AV__", then a code looked up from the exterior aluminum base color answer, then
    ''' "CAFE-1.375", and finally "L" for assembly 379 or "R" for assembly 380. Example: if the
    ''' lookup yields a code C and AssemblyID is 379, the result is "AV__" &amp; C &amp;
    ''' "CAFE-1.375L"; any other assembly gets no side letter.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case595(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case595 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty

        ' Holds the raw color answer until the lookup table translates it into the appended code.
        Dim strReturnValue As String = ""


        Dim oWindowInfo_WNPC595 As New WindowInfo_WNPC595(oWindow)


        If True _
        Then

            strIntermediateValue = "AV__"

            GetWindowPartIDValue_Case595 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84112, GetWindowPartIDValue_Case595, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "AV__")

            'Begin Logical Tree - SetMainProperties
            oBOMRule.SetMainProperties(84113, 0, 0, 595, 0, 0)
            ' SetLookupProperties is called after SetMainProperties and before
            ' CSRuleVariableValue, so oBOMRule already carries both settings when the answer is
            ' read.
            oBOMRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")

            strReturnValue = CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC595.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))

            ' The string "487" names the same table number that SetLookupProperties received as an
            ' integer above. The color answer is the key, and the two middle arguments are passed
            ' empty.
            strIntermediateValue = DataAccess.LookupAttribute(strReturnValue, String.Empty, String.Empty, "487")

            GetWindowPartIDValue_Case595 &= strIntermediateValue

            ' The lookup step is logged under the lookup table's name rather than the appended
            ' text, although the running value passed here contains the code.
            AddHistoryLogEntryLookupTableRule(84113, GetWindowPartIDValue_Case595, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code Simplified")


            ' Appended directly after the color code, with no separator.
            strIntermediateValue = "CAFE-1.375"

            GetWindowPartIDValue_Case595 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84114, GetWindowPartIDValue_Case595, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "CAFE-1.375")
        End If

        ' The side letter is tested outside the If True block, on AssemblyID alone; 379 and 380
        ' are exclusive, so at most one letter is appended.
        If AssemblyID = 379 _
        Then

            strIntermediateValue = "L"

            GetWindowPartIDValue_Case595 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84115, GetWindowPartIDValue_Case595, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "L")
        End If

        If AssemblyID = 380 _
        Then

            strIntermediateValue = "R"

            GetWindowPartIDValue_Case595 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84116, GetWindowPartIDValue_Case595, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "R")
        End If

    End Function
#End Region

#Region "Case 596 - AP_A_slider_alum"
    ''' <summary>
    ''' Same shape as case 595, but with base "AH__", lookup table 451, tail "AFE-1.375" and no side
    ''' letter, so the result does not depend on AssemblyID.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case596(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case596 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty

        Dim strReturnValue As String = ""


        Dim oWindowInfo_WNPC596 As New WindowInfo_WNPC596(oWindow)


        If True _
        Then

            strIntermediateValue = "AH__"

            GetWindowPartIDValue_Case596 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84117, GetWindowPartIDValue_Case596, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "AH__")

            'Begin Logical Tree - SetMainProperties
            oBOMRule.SetMainProperties(84118, 0, 0, 596, 0, 0)
            oBOMRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")

            strReturnValue = CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC596.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))

            ' Table 451 is given as an integer to SetLookupProperties and as the string "451"
            ' here; change both together.
            strIntermediateValue = DataAccess.LookupAttribute(strReturnValue, String.Empty, String.Empty, "451")

            GetWindowPartIDValue_Case596 &= strIntermediateValue

            AddHistoryLogEntryLookupTableRule(84118, GetWindowPartIDValue_Case596, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code")


            strIntermediateValue = "AFE-1.375"

            GetWindowPartIDValue_Case596 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84119, GetWindowPartIDValue_Case596, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "AFE-1.375")
        End If

    End Function
#End Region

#Region "Case 597 - LLL-SL"
    ''' <summary>
    ''' Starts from "HH___ANESL-" and appends a number derived from the sill extension answer, then
    ''' one derived from the anodized sill extension answer. In VB, a doubled quote inside a literal
    ''' is a single quote character, so "1 1/4""" compares against 1 1/4 followed by an inch mark.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case597(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case597 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        Dim oWindowInfo_WNPC597 As New WindowInfo_WNPC597(oWindow)


        If True _
        Then

            strIntermediateValue = "HH___ANESL-"

            GetWindowPartIDValue_Case597 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84152, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "HH___ANESL-")
        End If

        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84153, 0, 0, 597, 0, 0)
        ' The five sill extension tests compare one answer with distinct literals, so for a
        ' consistent answer at most one of "1", "2", "2.5", "4" or "1.5" is appended, and their
        ' order in the code does not change the result. Example: a 2 1/2 inch answer gives
        ' "HH___ANESL-2.5".
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV2_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "1 1/4""" _
        Then

            strIntermediateValue = "1"

            GetWindowPartIDValue_Case597 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84153, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "1")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84154, 0, 0, 597, 0, 0)
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV2_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "2""" _
        Then

            strIntermediateValue = "2"

            GetWindowPartIDValue_Case597 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84154, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "2")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84155, 0, 0, 597, 0, 0)
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV2_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "2 1/2""" _
        Then

            strIntermediateValue = "2.5"

            GetWindowPartIDValue_Case597 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84155, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "2.5")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84156, 0, 0, 597, 0, 0)
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV2_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "4""" _
        Then

            strIntermediateValue = "4"

            GetWindowPartIDValue_Case597 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84156, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "4")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(84364, 0, 0, 597, 0, 0)
        ' Each block passes the same ID to SetMainProperties and to its history entry; the IDs
        ' need not be in numeric order, as 84364 here and 86782 below show.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV2_Frame_SillExtensionAnswer, RuleSections.Frame, "Frame", "Sill Extension")) = "1 1/2""" _
        Then

            strIntermediateValue = "1.5"

            GetWindowPartIDValue_Case597 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84364, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "1.5")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(86782, 0, 0, 597, 0, 0)
        ' The anodized tests read a different question from the group above and are not exclusive
        ' with it, so when both questions match, both numbers are appended in order with no
        ' separator. Each test accepts the plain answer or its "- Loose" variant, and both 1 1/4
        ' inch forms map to "1".
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV3_Frame_AnodizedSillExtensionAnswer, RuleSections.Frame, "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension" _
        OrElse CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV3_Frame_AnodizedSillExtensionAnswer, RuleSections.Frame, "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension - Loose" _
        Then

            strIntermediateValue = "1"

            GetWindowPartIDValue_Case597 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(86782, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "1")
        End If
        'End Logical Tree - SetMainProperties


        'Begin Logical Tree - SetMainProperties
        oBOMRule.SetMainProperties(85261, 0, 0, 597, 0, 0)
        ' Either 1 1/2 inch anodized form, plain or loose, appends "1.5". If neither question
        ' matches anything, the result is just "HH___ANESL-", with its trailing dash.
        If CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV3_Frame_AnodizedSillExtensionAnswer, RuleSections.Frame, "Frame", "Anodized Sill Extension")) = "1 1/2"" Anodized Sill Extension" _
        OrElse CSRuleVariableValue(oBOMRule, New RuleVariable("QV3_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.QuestionVariable, oWindowInfo_WNPC597.QV3_Frame_AnodizedSillExtensionAnswer, RuleSections.Frame, "Frame", "Anodized Sill Extension")) = "1 1/2"" Anodized Sill Extension - Loose" _
        Then

            strIntermediateValue = "1.5"

            GetWindowPartIDValue_Case597 &= strIntermediateValue

            AddHistoryLogEntryStandardValueRule(85261, GetWindowPartIDValue_Case597, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendStandardPartNumber, BomHistoryTargets.PartNumber, "1.5")
        End If
        'End Logical Tree - SetMainProperties

    End Function
#End Region

#Region "Case 598 - ACAULKINGMPC"
    ''' <summary>
    ''' Returns "ACAULKINGMPC" for any assembly when the window's series ID is 18; windows of any
    ''' other series get an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case598(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        GetWindowPartIDValue_Case598 = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oBOMRule As New BOMRule
        oBOMRule.Window = oWindow
        oBOMRule.Wrapping = oWrapping
        oBOMRule.GrilleApp = oGrilleApp

        Dim strIntermediateValue As String = String.Empty


        Dim oWindowInfo_WNPC598 As New WindowInfo_WNPC598(oWindow)


        If (oWindowInfo_WNPC598.iSeriesID = 18) _
        Then

            strIntermediateValue = "ACAULKINGMPC"

            GetWindowPartIDValue_Case598 = strIntermediateValue

            AddHistoryLogEntryStandardValueRule(84504, GetWindowPartIDValue_Case598, AssemblyID, -1, PartID, -1, BomHistoryActions.CreateStandardPartNumber, BomHistoryTargets.PartNumber, "ACAULKINGMPC")
        End If

    End Function
#End Region

End Class
