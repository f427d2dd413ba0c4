' Works out a production lead-time total and a pipe-separated list of reason codes for a
' configured window or door, and tests question, dimension and grille rules against it. It also
' holds helpers that check question answers, sum glass area, set peep-site visibility and look up
' standard quick-ship sidelite sizes. GenerateLineProductionCustomProperties receives Codes and
' Total by reference and only ever raises Total. It records each reason through
' GenerateLineProductionAppendToCode, which replaces the placeholder "Regular" with real codes.
' The three Evaluation functions share one compare scheme: a method string containing EQUAL or
' FIND, optionally with NOT, yields the accepted code and days on a hit. peep_filter scans a whole
' windowset first and only then sets the peep-site question on every window through
' PeepSiteCloaker.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Math
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class BrickmouldDimensionCalculator
	Inherits GeneratedScript_TransformLogic

#Region " New Windows Json Format GROUP and QUESTION name constants "

#End Region

#Region " CurrentLine Production Time Custom Transform Properties "

    ''' <summary>
    ''' Adds product-specific reasons to Codes and raises Total to the largest lead time that
    ''' applies; Total is never lowered, so this can run after other rules without undoing them. The
    ''' branch is chosen by ProductType: sidelites, FDS entryway doors, a fixed list of types that
    ''' are skipped, and everything else.
    ''' </summary>
    Private Sub GenerateLineProductionCustomProperties(ByRef ow As Window, ByRef Codes As String, ByRef Total As Integer)
        Select Case ow.ProductType
            Case ProductTypes.PTO_SIDELITE
                ' A sidelite counts as custom glass only when its direct-set option and glass
                ' family both match IsSideliteWithCustomGlass; any failure inside that check
                ' yields False and falls to the lookup path.
                If IsSideliteWithCustomGlass(ow) Then
                    ' THE LOGIC IF SIDELITE IS SELECTED WITH CUSTOM GLASS
                    Const ptoglassvalue As Integer = 56
                    ' PTOGLASS is appended even when Total is already 56 or more, so the code
                    ' appears whether or not it changes the total.
                    GenerateLineProductionAppendToCode(Codes, "PTOGLASS")
                    If Total < ptoglassvalue Then
                        Total = ptoglassvalue
                    End If
                Else
                    'Normal glass type logic is to be executed if Local Glass, Standard Glass or No Glass or Sidelite with Fixed Dimensions with Customer Glass)
                    Try
                        ' An empty lookup code leaves Codes and Total untouched, and any exception
                        ' in the lookup or lead-time read is swallowed with the same result.
                        Dim GlassDescription As String = GenerateGlassLookupCode(ow)
                        If GlassDescription <> "" Then
                            Dim GlassDays As Integer = GetGlassLeadTime(GlassDescription)
                            ' DECLITE is recorded only when the glass lead time actually raises
                            ' Total; for example, with Total 30 and GlassDays 20 nothing changes,
                            ' while GlassDays 40 sets Total to 40 and appends DECLITE.
                            If Total < GlassDays Then
                                Total = GlassDays
                                GenerateLineProductionAppendToCode(Codes, "DECLITE")
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            ' FDS entryway doors skip the glass lead-time lookup and use shape and glass-family
            ' checks instead.
            Case ProductTypes.FDS_Entryway_Door
                '25 condition for FDS Entryway doors
                If ow.Shape <> WindowTypes.Rectangle Then
                    ' Any shape other than Rectangle appends SHAPE and puts a floor of 28 under
                    ' Total; a Total already above 28 is kept.
                    GenerateLineProductionAppendToCode(Codes, "SHAPE")
                    If Total < 28 Then Total = 28
                End If
                ' The glass family is upper-cased before each test, so the match ignores case and
                ' finds the word anywhere in the name. One match among the six words is enough;
                ' the tests do not depend on each other or on their order.
                Dim IsPTOGLS As Boolean = False
                Dim dGlassFamily As String = CSSharedFunctions.GetAnswerBackendName(ow, qgDOORPANEL, qDOORPANELGLASSFAMILY)
                If dGlassFamily.ToUpper.Contains("NOVATECH") Then
                    IsPTOGLS = True
                End If
                If dGlassFamily.ToUpper.Contains("SPECIALTY") Then
                    IsPTOGLS = True
                End If
                If dGlassFamily.ToUpper.Contains("VERRE") Then
                    IsPTOGLS = True
                End If
                If dGlassFamily.ToUpper.Contains("VITRE") Then
                    IsPTOGLS = True
                End If
                If dGlassFamily.ToUpper.Contains("TRIMLITE") Then
                    IsPTOGLS = True
                End If
                If dGlassFamily.ToUpper.Contains("ODL") Then
                    IsPTOGLS = True
                End If
                If IsPTOGLS Then
                    GenerateLineProductionAppendToCode(Codes, "PTOGLASS")
                    ' With both a shape and a glass-family match, Codes ends as SHAPE|PTOGLASS and
                    ' Total is at least 56.
                    If Total < 56 Then Total = 56
                End If
            ' These product types add no codes and leave Total as it came in.
            Case ProductTypes.FDS_Passage_Door, ProductTypes.Check_Rail_PTO, ProductTypes.Unreinforced_Egress, ProductTypes.Flush_Full_Flush, ProductTypes.Medium_Stile
                'Do nothing
            Case Else
                'Normal glass type logic is to be executed for window and doors excluding Egress doors.
                Try
                    ' Same glass lead-time rule as the non-custom sidelite path: DECLITE is added
                    ' only when the lead time raises Total.
                    Dim GlassDescription As String = GenerateGlassLookupCode(ow)
                    If GlassDescription <> "" Then
                        Dim GlassDays As Integer = GetGlassLeadTime(GlassDescription)
                        If Total < GlassDays Then
                            Total = GlassDays
                            GenerateLineProductionAppendToCode(Codes, "DECLITE")
                        End If
                    End If
                Catch ex As Exception
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Merges one code into a pipe-separated list held in returnValue. The placeholder "Regular" is
    ''' replaced outright, an empty string takes the code with no separator, and otherwise the code
    ''' is joined with "|". Example: "Regular" + SHAPE gives "SHAPE"; then PTOGLASS gives
    ''' "SHAPE|PTOGLASS"; then SHAPE again leaves it unchanged.
    ''' </summary>
    Private Sub GenerateLineProductionAppendToCode(ByRef returnValue As String, ByVal NewValue As String)
        If returnValue = "Regular" Then
            returnValue = NewValue
        Else
            ' This is a substring test, so a new code that already appears inside an existing one
            ' is also skipped.
            If Not returnValue.Contains(NewValue) Then
                If returnValue.Length > 0 Then
                    returnValue &= "|"
                End If
                returnValue &= NewValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests one question's current answer against CompareValue and returns (AcceptedCode,
    ''' AcceptedDays) on a hit, or ("", 0) otherwise. A missing group or question, a hidden
    ''' question, an unhandled question type and an empty or UNANSWERED value all give ("", 0).
    ''' </summary>
    Private Function GenerateLineProductionTimeQuestionEvaluation(ByVal ow As Window, ByVal QuestionGroup As String, ByVal QuestionName As String, ByVal CompareMethod As String, ByVal CompareValue As String, ByVal AcceptedCode As String, ByVal AcceptedDays As Integer) As KeyValuePair(Of String, Integer)
        Dim retCode As String = ""
        Dim retDays As Integer = 0
        If ow.QuestionGroups(QuestionGroup) IsNot Nothing Then
            If ow.QuestionGroups(QuestionGroup).Questions(QuestionName) IsNot Nothing Then
                If ow.QuestionGroups(QuestionGroup).Questions(QuestionName).Visible Then
                    Dim CurrentQuestionValue As String = ""
                    ' Only the drop-down and smart-number answers are upper-cased here. Multiplier
                    ' and alphanumeric values are compared as read, while CompareValue is always
                    ' upper-cased below.
                    Select Case ow.QuestionGroups(QuestionGroup).Questions(QuestionName).QuestionType
                        Case QuestionTypes.Multiplier
                            CurrentQuestionValue = ow.QuestionGroups(QuestionGroup).Questions(QuestionName).CurrentFloatValue.ToString
                        Case QuestionTypes.AlphaNumeric
                            CurrentQuestionValue = ow.QuestionGroups(QuestionGroup).Questions(QuestionName).CurrentStringValue
                        Case QuestionTypes.DropDownStyle
                            If ow.QuestionGroups(QuestionGroup).Questions(QuestionName).CurrentAnswer IsNot Nothing Then
                                CurrentQuestionValue = ow.QuestionGroups(QuestionGroup).Questions(QuestionName).CurrentAnswerBackendName.ToUpper
                            End If
                        Case QuestionTypes.SmartNumber
                            If ow.QuestionGroups(QuestionGroup).Questions(QuestionName).CurrentAnswer IsNot Nothing Then
                                CurrentQuestionValue = ow.QuestionGroups(QuestionGroup).Questions(QuestionName).CurrentAnswerBackendName.ToUpper
                            End If
                    End Select
                    ' An UNANSWERED answer is treated as blank, so no rule can match an unanswered
                    ' question, not even a NOT rule.
                    If CurrentQuestionValue = "UNANSWERED" Then CurrentQuestionValue = ""
                    If CurrentQuestionValue <> "" Then
                        Dim NOTOption As Boolean = False
                        ' CompareMethod is read by substring. NOT anywhere flips the test, and
                        ' EQUAL is checked before FIND, so a method containing both uses equality.
                        ' A method with neither returns no match. Example: method "NOT EQUAL",
                        ' value "WHITE", answer "BROWN" gives the accepted code and days.
                        If CompareMethod.ToUpper.Contains("NOT") Then
                            NOTOption = True
                        End If
                        If CompareMethod.ToUpper.Contains("EQUAL") Then
                            If CurrentQuestionValue = CompareValue.ToUpper Then
                                If Not NOTOption Then
                                    retCode = AcceptedCode
                                    retDays = AcceptedDays
                                End If
                            Else
                                If NOTOption Then
                                    retCode = AcceptedCode
                                    retDays = AcceptedDays
                                End If
                            End If
                        ElseIf CompareMethod.ToUpper.Contains("FIND") Then
                            ' FIND is a containment test on the answer, so CompareValue "GRID"
                            ' matches an answer such as "GRID 2X2" once it is upper-cased.
                            If CurrentQuestionValue.Contains(CompareValue.ToUpper) Then
                                If Not NOTOption Then
                                    retCode = AcceptedCode
                                    retDays = AcceptedDays
                                End If
                            Else
                                If NOTOption Then
                                    retCode = AcceptedCode
                                    retDays = AcceptedDays
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return New KeyValuePair(Of String, Integer)(retCode, retDays)
    End Function

    ''' <summary>
    ''' Applies the same EQUAL/FIND/NOT scheme to a dimension, with both sides upper-cased. Unlike
    ''' the question and grille versions, it returns "Regular" as the code when nothing matches,
    ''' with days 0.
    ''' </summary>
    Private Function GenerateLineProductionTimeDimensionEvaluation(ByVal ow As Window, ByVal DimensionName As String, ByVal DimensionAttribute As String, ByVal CompareMethod As String, ByVal CompareValue As String, ByVal AcceptedCode As String, ByVal AcceptedDays As Integer) As KeyValuePair(Of String, Integer)
        Dim retCode As String = ""
        Dim retDays As Integer = 0
        If ow.Dimensions(DimensionName) IsNot Nothing Then
            Dim CurrentDimension As String = ""
            ' VALUE compares the numeric dimension turned to text, and DISPLAY compares the
            ' current answer's display name. Any other attribute, or DISPLAY with no current
            ' answer, leaves the value blank and returns Regular.
            Select Case DimensionAttribute.ToUpper
                Case "VALUE"
                    CurrentDimension = ow.Dimensions(DimensionName).Value.ToString
                Case "DISPLAY"
                    If ow.Dimensions(DimensionName).CurrentAnswer IsNot Nothing Then
                        CurrentDimension = ow.Dimensions(DimensionName).CurrentAnswer.DisplayName
                    End If
            End Select
            If CurrentDimension <> "" Then
                Dim NOTOption As Boolean = False
                If CompareMethod.ToUpper.Contains("NOT") Then
                    NOTOption = True
                End If
                If CompareMethod.ToUpper.Contains("EQUAL") Then
                    If CurrentDimension.ToUpper = CompareValue.ToUpper Then
                        If Not NOTOption Then
                            retCode = AcceptedCode
                            retDays = AcceptedDays
                        End If
                    Else
                        If NOTOption Then
                            retCode = AcceptedCode
                            retDays = AcceptedDays
                        End If
                    End If
                ElseIf CompareMethod.ToUpper.Contains("FIND") Then
                    If CurrentDimension.ToUpper.Contains(CompareValue.ToUpper) Then
                        If Not NOTOption Then
                            retCode = AcceptedCode
                            retDays = AcceptedDays
                        End If
                    Else
                        If NOTOption Then
                            retCode = AcceptedCode
                            retDays = AcceptedDays
                        End If
                    End If
                End If
            End If
        End If
        ' Returning "Regular" rather than "" lets the result go straight into
        ' GenerateLineProductionAppendToCode, where "Regular" is the placeholder that later codes
        ' replace.
        If retCode = "" Then retCode = "Regular"
        Return New KeyValuePair(Of String, Integer)(retCode, retDays)
    End Function

    ''' <summary>
    ''' Applies the EQUAL/FIND/NOT scheme to the grille pattern's or grille application's
    ''' identifier, both upper-cased. A missing grille object or an unknown EvaluationCode returns
    ''' ("", 0).
    ''' </summary>
    Private Function GenerateLineProductionTimeGrillsEvaluation(ByVal ow As Window, ByVal EvaluationCode As String, ByVal CompareMethod As String, ByVal CompareValue As String, ByVal AcceptedCode As String, ByVal AcceptedDays As Integer) As KeyValuePair(Of String, Integer)
        'EvaluationCode is PATTERN or TYPE
        Dim retCode As String = ""
        Dim retDays As Integer = 0
        Dim CurrentCompare As String = ""
        Select Case EvaluationCode.ToUpper
            Case "PATTERN"
                If ow.Grillepattern IsNot Nothing Then
                    ' The identifiers are turned into text, so EQUAL and FIND work on their string
                    ' form; for example, FIND "1" also matches "12".
                    CurrentCompare = CStr(ow.Grillepattern.GPI)
                End If
            Case "TYPE"
                If ow.Grilleapp IsNot Nothing Then
                    CurrentCompare = ow.Grilleapp.GAI.ToString
                End If
        End Select
        If CurrentCompare <> "" Then
            Dim NOTOption As Boolean = False
            If CompareMethod.ToUpper.Contains("NOT") Then
                NOTOption = True
            End If
            If CompareMethod.ToUpper.Contains("EQUAL") Then
                If CurrentCompare.ToUpper = CompareValue.ToUpper Then
                    If Not NOTOption Then
                        retCode = AcceptedCode
                        retDays = AcceptedDays
                    End If
                Else
                    If NOTOption Then
                        retCode = AcceptedCode
                        retDays = AcceptedDays
                    End If
                End If
            ElseIf CompareMethod.ToUpper.Contains("FIND") Then
                If CurrentCompare.ToUpper.Contains(CompareValue.ToUpper) Then
                    If Not NOTOption Then
                        retCode = AcceptedCode
                        retDays = AcceptedDays
                    End If
                Else
                    If NOTOption Then
                        retCode = AcceptedCode
                        retDays = AcceptedDays
                    End If
                End If
            End If
        End If
        ' No match gives an empty code and 0 days, so a caller taking the maximum of days is not
        ' affected.
        Return New KeyValuePair(Of String, Integer)(retCode, retDays)
    End Function

#End Region

#Region " Javascript code into the Transform Script "

    ''' <summary>
    ''' Returns True unless some visible question in the group has an answer of UNANSWERED or one
    ''' made only of spaces. Hidden and missing questions are ignored, so a group with none visible
    ''' counts as answered.
    ''' </summary>
    Private Function isAllQuestionGroupAnswered(ByVal oWindow As Window, ByVal QuestionGroup As String) As Boolean
        Dim isAllQuestionAnswered As Boolean = True
        Try
            If oWindow.QuestionGroups(QuestionGroup).Questions IsNot Nothing Then
                For iquestRef As Integer = 0 To (oWindow.QuestionGroups(QuestionGroup).Questions.Count - 1)
                    If oWindow.QuestionGroups(QuestionGroup).Questions(iquestRef) IsNot Nothing Then
                        If oWindow.QuestionGroups(QuestionGroup).Questions(iquestRef).Visible Then
                            Dim answerValue As String = CSSharedFunctions.GetAnswerBackendName(oWindow, QuestionGroup, oWindow.QuestionGroups(QuestionGroup).Questions(iquestRef).BackendName)
                            ' "Unanswered".ToUpper is the literal UNANSWERED, so this matches the
                            ' upper-case backend name.
                            If answerValue = "Unanswered".ToUpper Or answerValue.Replace(" ", "") = "" Then
                                isAllQuestionAnswered = False
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return isAllQuestionAnswered
    End Function

    ''' <summary>
    ''' Returns True only if every visible question in the group is still UNANSWERED or blank; a
    ''' single real answer makes it False. Despite the variable name, True here means nothing has
    ''' been answered.
    ''' </summary>
    Private Function isAllQuestionGroupNotAnswered(ByVal oWindow As Window, ByVal QuestionGroup As String) As Boolean
        Dim isAllQuestionAnswered As Boolean = True
        Dim isSteelSlabNotAnswered As Boolean
        Dim answerValue As String
        Try
            If oWindow.QuestionGroups(QuestionGroup).Questions IsNot Nothing Then
                For iquestRef As Integer = 0 To (oWindow.QuestionGroups(QuestionGroup).Questions.Count - 1)
                    If oWindow.QuestionGroups(QuestionGroup).Questions(iquestRef) IsNot Nothing Then
                        If oWindow.QuestionGroups(QuestionGroup).Questions(iquestRef).Visible Then
                            Dim QuestionName As String = oWindow.QuestionGroups(QuestionGroup).Questions(iquestRef).BackendName
                            isSteelSlabNotAnswered = False
                            ' The steel slab question of the door panel group is left out of the
                            ' check, so answering it alone does not make the group count as
                            ' answered.
                            If QuestionGroup = qgDOORPANEL Then
                                If QuestionName = qDOORPANELSTEELSLAB Then
                                    isSteelSlabNotAnswered = True
                                End If
                            End If
                            If Not isSteelSlabNotAnswered Then
                                answerValue = CSSharedFunctions.GetAnswerBackendName(oWindow, QuestionGroup, QuestionName)
                                ' Both the UNANSWERED marker and an answer of only spaces count as
                                ' not answered; any other value clears the result.
                                If answerValue <> "UNANSWERED" Then
                                    If answerValue.Replace(" ", "") <> "" Then
                                        'This is not ideal if we have update the Answers to be empty string
                                        'But we should not receive complex window file
                                        'And treat empty like unanswered perhaps we should use a function in PK.pc to check the question answered.
                                        isAllQuestionAnswered = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return isAllQuestionAnswered
    End Function

    ''' <summary>
    ''' Returns True when the unit's direct-set sidelite option is one of the listed values and the
    ''' sidelite glass family is not one of the three standard names. A missing group or question,
    ''' or an exception, leaves False.
    ''' </summary>
    Private Function IsSideliteWithCustomGlass(ByVal oWindow As Window) As Boolean
        Dim willSelectLevel2 As Boolean = False
        Dim SideliteGlassFamily As String
        Try
            If oWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                If oWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS) IsNot Nothing Then
                    Select Case oWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).CurrentAnswerBackendName
                        ' Only these option answers lead to the glass family check; any other
                        ' option returns False without reading the glass family.
                        Case "PVC Direct Set", "Full Lite", "1/2 Lite", "53", "64", "3/4 Lite"
                            If oWindow.QuestionGroups(qgSIDELITEPANEL) IsNot Nothing Then
                                If oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) IsNot Nothing Then
                                    SideliteGlassFamily = oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName
                                    Select Case SideliteGlassFamily
                                        Case "No Glass", "Standard Complete Line", "Standard Quick Ship"
                                            willSelectLevel2 = False
                                        Case Else
                                            ' Any glass family outside the three listed names,
                                            ' including UNANSWERED, counts as custom glass.
                                            willSelectLevel2 = True
                                    End Select
                                End If
                            End If
                        Case Else
                            willSelectLevel2 = False
                    End Select
                End If
            End If
        Catch ex As Exception
        End Try
        Return willSelectLevel2
    End Function

    ''' <summary>
    ''' True only for a PTO_SIDELITE window whose direct-set option is "PVC Direct Set" and whose
    ''' Call Width answer contains "16". A null window, any other product type or any other option
    ''' returns False.
    ''' </summary>
    Private Function IsFullSideliteWithFixedSizeDecorativeGlass(ByVal oW As Window) As Boolean
        Dim bReturn As Boolean = False

        If oW Is Nothing Then Return bReturn
        If oW.ProductType <> ProductTypes.PTO_SIDELITE Then Return bReturn

        If oW.QuestionGroups(qgUNITTYPE) IsNot Nothing AndAlso oW.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS) IsNot Nothing Then
            Select Case oW.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).CurrentAnswerBackendName
                Case "PVC Direct Set"
                    ' The checks short-circuit left to right, so the answer name is read only when
                    ' the dimension exists, and Contains runs only on a name that is not null.
                    If oW.Dimensions("Call Width") IsNot Nothing AndAlso oW.Dimensions("Call Width").CurrentAnswerBackendName IsNot Nothing AndAlso oW.Dimensions("Call Width").CurrentAnswerBackendName.Contains("16") Then
                        bReturn = True
                    End If
            End Select
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Adds up glass area over all pieces after rounding each height and width up to the next even
    ''' whole number. A null window or empty glass list gives 0.0.
    ''' </summary>
    Private Function GetWindowArea(ByVal window As Window) As Double
        Dim iheight As Integer
        Dim iWidth As Integer
        Dim GlassArea As Double

        GlassArea = 0.0

        iheight = 0
        iWidth = 0

        If Not window Is Nothing AndAlso Not window.Glass Is Nothing AndAlso window.Glass.Count > 0 Then
            For ctr As Integer = 0 To window.Glass.Count - 1
                If Not window.Glass(ctr) Is Nothing Then
                    iheight = 0
                    iWidth = 0
                    ' Ceiling first, then bump odd values by one. Example: height 23.2 becomes 24
                    ' and stays 24, width 30.5 becomes 31 and then 32, so that piece adds 24 × 32
                    ' = 768.
                    If window.Glass(ctr).Height > 0 Then
                        iheight = Math.Ceiling(CDec(window.Glass(ctr).Height))
                        If iheight Mod 2 = 1 Then
                            iheight = iheight + 1
                        End If
                    End If
                    If window.Glass(ctr).Width > 0 Then
                        iWidth = Math.Ceiling(CDec(window.Glass(ctr).Width))
                        If iWidth Mod 2 = 1 Then
                            iWidth = iWidth + 1
                        End If
                    End If
                    ' A piece with a height or width of zero or less contributes nothing, because
                    ' both rounded sides must be positive.
                    If iheight > 0 And iWidth > 0 Then
                        ' GlassArea is added per piece, so with several pieces the value
                        ' returned is the sum over all qualifying pieces.
                        GlassArea += iheight * iWidth
                    End If

                End If
            Next
        End If
        Return GlassArea

    End Function

#End Region


#Region " Peep Sites Filter "
    ''' <summary>
    ''' Checks every window in the set and then sets the peep-site question on every window at once.
    ''' The flag is not reset at the start of each window, so what happens after the loop depends on
    ''' the state left by the last window.
    ''' </summary>
    Private Sub peep_filter(ByVal windowset As Windowset)
        'checks if Windows had peep sites and windows of Unit Style PTO SupplySide etc are supplyside and displayside is double non glass
        'if true then shows the peepsites question else hides the peep question

        Dim PeepSiteRemoveFlag As Boolean = False
        For Each oW As Window In windowset.Windows
            'If PeepSite- check for Windows Unit type
            If Not oW.QuestionGroups(qgHARDWARE) Is Nothing Then
                If Not oW.QuestionGroups(qgHARDWARE).Questions(qPEEPSITE) Is Nothing Then
                    ' Seeing the peep-site question only marks the window for the unit-style
                    ' checks; the flag is cleared right away and then set again by the glass rules
                    ' below.
                    PeepSiteRemoveFlag = True
                End If
            End If
            If PeepSiteRemoveFlag Then
                PeepSiteRemoveFlag = False
                ' For these product types the door panel glass family decides: UNANSWERED or NO
                ' GLASS sets the flag, and so does a glass quantity of 2.
                If oW.ProductType = ProductTypes.Entrance_Door Or oW.ProductType = ProductTypes.Passage_Door Or oW.ProductType = ProductTypes.PTO_Window Or oW.ProductType = ProductTypes.Medium_Stile_PTO Or oW.ProductType = ProductTypes.Flush_Full_Flush_PTO Or oW.ProductType = ProductTypes.Unreinforced_Egress_PTO Then
                    'peeps allowed this unit style
                    If oW.QuestionGroups(qgDOORPANEL) IsNot Nothing Then
                        'DoorPanel
                        If Not oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY) Is Nothing Then
                            If oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer IsNot Nothing Then
                                'there is an Answer- DoorPanel
                                Dim currentAnswerName As String = oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName.ToUpper
                                If currentAnswerName = "" Then
                                    'do nothing            
                                ElseIf currentAnswerName = "UNANSWERED" Then
                                    PeepSiteRemoveFlag = True
                                ElseIf currentAnswerName = "NO GLASS" Then
                                    PeepSiteRemoveFlag = True
                                End If
                                'If Not answer is a DependentAttr and the glass family requires single glass then set the  peepRemoveFlag to true
                                If Not PeepSiteRemoveFlag Then
                                    ' A glass family can have an answer while its quantity does
                                    ' not, so the quantity answer is tested for null before Val
                                    ' reads it. Val turns a backend name such as "2" into 2, and a
                                    ' name that is not numeric gives 0.
                                    If Not oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSQUANTITY) Is Nothing Then
                                        'there is a glass quantitiy question
                                        If oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSQUANTITY).CurrentAnswer IsNot Nothing Then
                                            'this is the quantitiy answer
                                            'at the start of product match, the first glassfamily will have an answer but no quantity answer.
                                            'so we go again picking the answers, when the answer can be derived from the first one we do not select the answer and glass family quantity
                                            'there by glass family quantiy is not selected and we get a quantity answer. so we need to check the null value before going ahead.
                                            If Val(oW.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSQUANTITY).CurrentAnswer.BackendName) = 2 Then
                                                PeepSiteRemoveFlag = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Sidelites follow the same rule using the sidelite panel's glass family and
                    ' glass quantity questions.
                    If oW.ProductType = ProductTypes.PTO_SIDELITE Then
                        If oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing Then
                        Else
                            If Not oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswer Is Nothing Then
                                'GlassFamily is answered
                                Dim currentAnswerName As String = oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName.ToUpper
                                If currentAnswerName = "" Then
                                    'do nothing
                                ElseIf currentAnswerName = "UNANSWERED" Then
                                    PeepSiteRemoveFlag = True
                                ElseIf currentAnswerName = "NO GLASS" Then
                                    PeepSiteRemoveFlag = True
                                End If
                                If Not PeepSiteRemoveFlag Then
                                    If Not oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSQUANTITY) Is Nothing Then
                                        If Not oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSQUANTITY).CurrentAnswer Is Nothing Then
                                            'GlassQuantity is answered
                                            If Val(oW.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSQUANTITY).CurrentAnswer.BackendName) = 2 Then
                                                PeepSiteRemoveFlag = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If


            ' A YES answer to the unit's internal-options question sets the flag no matter what
            ' the glass checks found.
            If oW.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS) IsNot Nothing AndAlso _
        oW.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS).CurrentAnswer IsNot Nothing AndAlso _
        oW.QuestionGroups(qgUNITTYPE).Questions(qUNITINTERNALOPTIONS).CurrentAnswer.BackendName.ToUpper = "YES" Then
                PeepSiteRemoveFlag = True
            End If
        Next
        ' A set flag calls the cloaker with hide False, which makes the question visible; a clear
        ' flag hides it. The same visibility goes to every window in the set.
        If PeepSiteRemoveFlag Then
            PeepSiteCloaker(windowset, False)
        Else
            PeepSiteCloaker(windowset, True)
        End If

    End Sub

    ''' <summary>
    ''' Sets the peep-site question's Visible to the opposite of hide on each window that has the
    ''' hardware group and that question; other windows are skipped.
    ''' </summary>
    Private Sub PeepSiteCloaker(ByVal windowset As Windowset, ByVal hide As Boolean)
        'Hides the PEEPSITE question from the window
        For Each oW As Window In windowset.Windows
            If Not oW.QuestionGroups(qgHARDWARE) Is Nothing Then
                If Not oW.QuestionGroups(qgHARDWARE).Questions(qPEEPSITE) Is Nothing Then
                    If hide Then
                        oW.QuestionGroups(qgHARDWARE).Questions(qPEEPSITE).Visible = False
                    Else
                        oW.QuestionGroups(qgHARDWARE).Questions(qPEEPSITE).Visible = True
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region "Code related to removal of level 2 in Direct set sidelites"

    ''' <summary>
    ''' Returns True only for a PTO_SIDELITE window whose model, glass width and glass height match
    ''' at least one attribute row. isSidelite picks the sidelite panel's custom glass questions,
    ''' while False picks the door panel's.
    ''' </summary>
    Private Function isStandardQuickShipDSAvailable(ByVal sourcewindow As Window, Optional ByVal isSidelite As Boolean = True) As Boolean
        Dim returnValue As Boolean = False
        Dim isNoGlass As Boolean = False
        If sourcewindow.ProductType = ProductTypes.PTO_SIDELITE Then
            'Attr1 = SideliteCustomWidth
            'Attr2= SideliteCustomHeight
            'Attr3= SideliteModelSystem
            Dim GroupID As Integer = 562
            ' attr3 holds the model-system answer, attr1 the glass width and attr2 the glass
            ' height; these go into the attribute query below.
            Dim attr3 As String = ""
            Dim attr2 As Single
            Dim attr1 As Single
            Dim _FrameWidthQuestion As Question = Nothing
            Dim _FrameHeightQuestion As Question = Nothing
            Dim _FrameModelSystemQuestion As Question = Nothing
            Dim _FrameWidthQuestionName As String = ""
            Dim _FrameHeightQuestionName As String = ""
            Dim _FrameModelSystemQuestionName As String = qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS
            Dim qgName As String = ""
            If isSidelite Then
                qgName = qgSIDELITEPANEL
                _FrameWidthQuestionName = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH
                _FrameHeightQuestionName = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT
            Else
                qgName = qgDOORPANEL
                _FrameWidthQuestionName = qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH
                _FrameHeightQuestionName = qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT
            End If
            _FrameWidthQuestion = CSSharedFunctions.GetQuestion(sourcewindow, qgName, _FrameWidthQuestionName)
            _FrameHeightQuestion = CSSharedFunctions.GetQuestion(sourcewindow, qgName, _FrameHeightQuestionName)

            _FrameModelSystemQuestion = CSSharedFunctions.GetQuestion(sourcewindow, qgUNITTYPE, _FrameModelSystemQuestionName)

            ' -1 marks a width or height whose question is missing or hidden; the frame-size
            ' fallback below relies on this marker.
            attr3 = ""
            attr2 = -1
            attr1 = -1
            isNoGlass = False

            ' With no usable model answer (question missing, hidden, unset or UNANSWERED),
            ' isNoGlass skips the database lookup and the result stays False.
            If _FrameModelSystemQuestion IsNot Nothing Then
                If _FrameModelSystemQuestion.Visible Then
                    If _FrameModelSystemQuestion.CurrentAnswer IsNot Nothing Then
                        ' Single quotes are doubled because attr3 is placed inside a quoted SQL
                        ' string literal.
                        attr3 = _FrameModelSystemQuestion.CurrentAnswerBackendName.Replace("'", "''")
                        If attr3.ToUpper = "UNANSWERED" Then
                            isNoGlass = True
                        End If
                    Else
                        isNoGlass = True
                    End If
                Else
                    isNoGlass = True
                End If
            Else
                isNoGlass = True
            End If

            If _FrameWidthQuestion IsNot Nothing Then
                If _FrameWidthQuestion.Visible Then
                    attr1 = _FrameWidthQuestion.CurrentFloatValue
                End If
            End If

            If _FrameHeightQuestion IsNot Nothing Then
                If _FrameHeightQuestion.Visible Then
                    attr2 = _FrameHeightQuestion.CurrentFloatValue
                End If
            End If

            'If the sidelite type is Standard get the width, height and frame width
            Dim FrameAdjust As Single = 0.0

            Try
                Dim _FrameThickness As Single = CSSharedFunctions.GetAnswerFloatValue(sourcewindow, qgFRAME, qFRAME__JAMB_THICKNESS)
                ' The jamb thickness selects a width adjustment: 1.25 and 1.3125 give 0, 1.5 gives
                ' 0.25, 1.625 gives 0.4375. Any other thickness, or an exception while reading it,
                ' leaves 0.
                Select Case _FrameThickness
                    Case 1.25
                        FrameAdjust = 0
                    Case 1.3125
                        FrameAdjust = 0
                    Case 1.5
                        FrameAdjust = 0.25
                    Case 1.625
                        FrameAdjust = 0.4375
                End Select
            Catch ex As Exception

            End Try

            ' When neither glass size is available, the frame size is checked instead. Example:
            ' jamb 1.5 and frame width 15.5 give 15.5 − 0.25 = 15.25, so with frame height 82.625
            ' the glass size becomes 13.5 × 79.3125. These values are exact in binary, so Single
            ' equality holds.
            If attr2 = -1 And attr1 = -1 Then
                Dim CW As Single = sourcewindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
                Dim CH As Single = sourcewindow.Dimensions(qDIMENSION__FRAME_HEIGHT).Value
                If CH = 82.625 And (CW - FrameAdjust) = 15.25 Then
                    attr2 = 79.3125
                    attr1 = 13.5
                End If
            End If

            'system floor going till 31st december 2012
            'for window sizes that fail CSR floor for framewidth 14 1/2'
            If attr1 = 1.0 Then
                ' A width answer of exactly 1.0 is replaced by 13.5 under the same adjusted frame
                ' width of 15.25; any other frame width keeps 1.0.
                Dim CW As Single = sourcewindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
                If (CW - FrameAdjust) = 15.25 Then
                    attr1 = 13.5
                End If
            End If

            If Not isNoGlass Then
                ' Numbers are turned into text with the current culture, and any comma is replaced
                ' by a dot, so a value written as 13,5 is sent as 13.5.
                Dim SQLstring As String = "Select attrvalue from attributes where groupid = " & GroupID.ToString & " and attr1 = '" & attr1.ToString.Replace(",", ".") & "' and attr2 = '" & attr2.ToString.Replace(",", ".") & "' and attr3 = '" & attr3 & "'"
                Dim rowCollection As DataTable = Nothing
                ' If rowCollection is still Nothing afterwards, or has no rows, the result stays
                ' False.
                FillAttributeDataset(SQLstring, rowCollection)
                If rowCollection IsNot Nothing Then
                    ' The first row that is not null is enough to return True; no other column is
                    ' checked.
                    For Each currentRow As DataRow In rowCollection.Rows
                        If currentRow IsNot Nothing Then
                            returnValue = True
                            Exit For
                        End If
                    Next
                End If
            End If

        End If
        ' Product types other than PTO_SIDELITE return False without any lookup.
        Return returnValue
    End Function

#End Region


End Class
