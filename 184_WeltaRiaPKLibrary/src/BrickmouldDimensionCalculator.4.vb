' Narrows the glass-related answer lists of a door panel or sidelite panel so that only
' combinations listed in the Attributes table can be picked. Each routine reads the panel's
' current answers and custom glass dimensions. It builds a SELECT against Attributes, runs it
' through FillAttributeDataset into a DataTable, and reveals the answers whose backend names
' appear in the result's first column. The isSidelite flag chooses the question group and names,
' and FilterMode picks the attribute groups: Regular reads 560 and 561, QuickShip reads 562 and
' 563. Later queries are keyed by earlier answers. Glass family comes first, then glazing method,
' then a composite lookup code built from dimensions, unit type, family and method, which keys
' glazing type, glass strength, energy glass and the final code lookup.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports System.Data.SqlClient
Imports ZALDETIA.CommonLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    'PanelToSize filter functions'


    '*End PanelToSize specific functions'************************************************

    'Start PanelToSize filtering functions'
#Region "PanelToSize Filtering"
    ''' <summary>
    ''' Reveals glass family answers listed in group 560 (Regular) or 562 (QuickShip) for the
    ''' current custom glass width and height and, when answered, the direct-set unit type. It acts
    ''' only when the window's ProductType equals 39. It never calls HideAllAnswers, so answers that
    ''' are already visible stay visible and only matching ones are switched on.
    ''' </summary>
    Private Sub PanelToSizeFilteringDirectSetGlassFamily(ByVal sourcewindow As WeltaRia.Window, ByVal FilterMode As DirectSetFilteringMode, Optional ByVal isSidelite As Boolean = True)
        If sourcewindow.ProductType = 39 Then
            'declare local variables
            Dim GroupName As String = ""
            Dim QuestionName As String = ""
            Dim DimensionName As String = ""
            Dim DimensionName2 As String = ""
            Dim BackEndValue As String = ""
            ' -1 marks a dimension whose question is missing or hidden, and it is written into the
            ' query as the text -1.
            Dim CurrentAnswerWidth As Single = -1
            Dim CurrentAnswerHeight As Single = -1
            Dim CurrentDimQuestion As WeltaRia.Question = Nothing
            Dim CurrentDimQuestion2 As WeltaRia.Question = Nothing
            Dim FrameWidthDim As Single, FrameHeightDim As Single

            'create temp list of answers for filtering
            Dim temp As System.Data.DataTable = Nothing
            'set default question name
            If isSidelite Then
                ' isSidelite defaults to True and selects the sidelite group and question names;
                ' False selects the door panel ones.
                GroupName = qgSIDELITEPANEL
                QuestionName = qSIDELITEGLASSFAMILY
                DimensionName = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH
                DimensionName2 = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT
            Else
                GroupName = qgDOORPANEL
                QuestionName = qDOORPANELGLASSFAMILY
                DimensionName = qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH
                DimensionName2 = qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT
            End If
            ' The unit type question comes from the unit type group whichever panel is being
            ' filtered, so door and sidelite lookups use the same unit type answer.
            Dim QuestionUnitType As WeltaRia.Question = GetQuestion(sourcewindow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)
            Dim sLookupQuestion As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, QuestionName)
            CurrentDimQuestion = GetQuestion(sourcewindow, GroupName, DimensionName)
            CurrentDimQuestion2 = GetQuestion(sourcewindow, GroupName, DimensionName2)
            ' A hidden dimension question is ignored even if it still holds a value, so only
            ' visible custom sizes take part in the lookup.
            If CurrentDimQuestion Is Nothing = False Then
                If CurrentDimQuestion.Visible = True Then
                    CurrentAnswerWidth = CurrentDimQuestion.CurrentFloatValue
                End If
            End If
            If CurrentDimQuestion2 Is Nothing = False Then
                If CurrentDimQuestion2.Visible = True Then
                    CurrentAnswerHeight = CurrentDimQuestion2.CurrentFloatValue
                End If
            End If


            'taking into account frame dimension variables
            If CurrentAnswerHeight = -1 And CurrentAnswerWidth = -1 Then
                FrameWidthDim = sourcewindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
                FrameHeightDim = sourcewindow.Dimensions(qDIMENSION__FRAME_HEIGHT).Value

                ' Only this exact frame pair substitutes glass sizes. For example, a frame 15.25
                ' wide by 82.625 high yields width 13.5 and height 79.3125, giving attr1 = '13.5'
                ' and attr2 = '79.3125'. Any other frame size, even one differing by a fraction,
                ' leaves both at -1, since the test is exact equality on Single values.
                If FrameHeightDim = 82.625 And FrameWidthDim = 15.25 Then
                    CurrentAnswerHeight = 79.3125
                    CurrentAnswerWidth = 13.5
                End If
            End If

            BackEndValue = ""
            Select Case FilterMode
                Case DirectSetFilteringMode.QuickShip 'quickship
                    ' Width uses ToString while height is concatenated directly; with Option
                    ' Strict Off both become their default string form, so 79.3125 becomes
                    ' '79.3125'. The attr3 clause is added only when the unit type has an answer,
                    ' so an unanswered unit type places no condition on attr3.
                    BackEndValue = BackEndValue & "SELECT DISTINCT attrvalue from Attributes where groupid = 562" & " and attr1 = '" & CurrentAnswerWidth.ToString & "' and attr2 = '" & CurrentAnswerHeight & "'"
                    If QuestionUnitType.CurrentAnswer Is Nothing Then
                    Else
                        ' Single quotes in the backend name are doubled so the value stays inside
                        ' its SQL quotes; every text value spliced into the queries below is
                        ' escaped the same way.
                        BackEndValue = BackEndValue & " and attr3 = '" & QuestionUnitType.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                Case DirectSetFilteringMode.Regular 'regular 
                    BackEndValue = BackEndValue & "SELECT DISTINCT attrvalue from Attributes where groupid = 560" & " and attr1 = '" & CurrentAnswerWidth.ToString & "' and attr2 = '" & CurrentAnswerHeight & "'"
                    If QuestionUnitType.CurrentAnswer Is Nothing Then
                    Else
                        BackEndValue = BackEndValue & " and attr3 = '" & QuestionUnitType.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
            End Select

            'fill the temp list to work with
            FillAttributeDataset(BackEndValue, temp)
            ' If FillAttributeDataset leaves temp as Nothing, no answers are revealed.
            If temp Is Nothing = False Then
                'go thru the listcontrol and set visible only what 
                'shows up in the datatable(temp)
                For Each solve0Answer As System.Data.DataRow In temp.Rows
                    If solve0Answer Is Nothing Then
                    Else
                        'make sure N/A, which is now "None" is not shown
                        If solve0Answer(0).ToString = "N/A" Then
                        Else
                            ' SetVisible receives the row's text directly. Any exception it raises
                            ' is swallowed, so one row without a usable answer does not stop the
                            ' remaining rows.
                            Try
                                sLookupQuestion.Answers.SetVisible(True, solve0Answer(0).ToString)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reveals the standard glazing method answers valid for the current glass dimensions, unit
    ''' type and chosen glass family, reading flddesc from group 560 or 562. It has no ProductType
    ''' check and hides every answer first, so the visible list becomes exactly "Unanswered" plus
    ''' the matches.
    ''' </summary>
    Private Sub PanelToSizeFilteringDirectSetGlazingMethod(ByVal sourcewindow As WeltaRia.Window, ByVal FilterMode As DirectSetFilteringMode, Optional ByVal isSidelite As Boolean = True)
        'declare local variables
        Dim GroupName As String = ""
        Dim QuestionName As String = ""
        Dim QuestionName2 As String = ""
        Dim DimensionName As String = ""
        Dim DimensionName2 As String = ""
        Dim BackEndValue As String = ""
        Dim CurrentAnswerWidth As Single = -1
        Dim CurrentAnswerHeight As Single = -1
        Dim CurrentDimQuestion As WeltaRia.Question = Nothing
        Dim CurrentDimQuestion2 As WeltaRia.Question = Nothing
        Dim future_answer As WeltaRia.AnswerList

        'create temp list of answers for filtering
        Dim temp As System.Data.DataTable = Nothing
        'set default question name
        If isSidelite Then
            GroupName = qgSIDELITEPANEL
            QuestionName = qSIDELITEGLASSFAMILY
            ' The method question is addressed by literal names rather than constants, and the
            ' same literals appear in PanelToSizeFilteringDirectSet_GenerateLookupCode, so
            ' renaming the question means changing both places.
            QuestionName2 = "Sidelite Standard Glazing Method"
            DimensionName = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH
            DimensionName2 = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT
        Else
            GroupName = qgDOORPANEL
            QuestionName = qDOORPANELGLASSFAMILY
            QuestionName2 = "Standard Glazing Method"
            DimensionName = qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH
            DimensionName2 = qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT
        End If

        Dim QuestionUnitType As WeltaRia.Question = GetQuestion(sourcewindow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)
        Dim QuestionPanelGlassFamily As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, QuestionName)
        Dim sLookupQuestion As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, QuestionName2)
        CurrentDimQuestion = GetQuestion(sourcewindow, GroupName, DimensionName)
        CurrentDimQuestion2 = GetQuestion(sourcewindow, GroupName, DimensionName2)

        Dim ano1 As String = ""
        Dim ano2 As String = ""
        Dim ano3 As String = ""

        ' An unanswered unit type or glass family becomes the literal "UNANSWERED", which is then
        ' compared with attr3 or attrvalue. A question that is missing entirely leaves its value
        ' at the initial empty string.
        If QuestionUnitType Is Nothing = False Then
            If QuestionUnitType.CurrentAnswer Is Nothing Then
                ano3 = "UNANSWERED"
            Else
                ano3 = QuestionUnitType.CurrentAnswerBackendName
            End If
        End If

        If QuestionPanelGlassFamily Is Nothing = False Then
            If QuestionPanelGlassFamily.CurrentAnswer Is Nothing = False Then
                ano1 = QuestionPanelGlassFamily.CurrentAnswerBackendName
            Else
                ano1 = "UNANSWERED"
            End If
        End If

        ' ano2 is filled here but is not used in the query built below.
        If sLookupQuestion Is Nothing = False Then
            If sLookupQuestion.CurrentAnswer Is Nothing = False Then
                ano2 = sLookupQuestion.CurrentAnswerBackendName
            End If
        End If
        If CurrentDimQuestion Is Nothing = False Then
            If CurrentDimQuestion.Visible = True Then
                CurrentAnswerWidth = CurrentDimQuestion.CurrentFloatValue
            End If
        End If

        If CurrentDimQuestion2 Is Nothing = False Then
            If CurrentDimQuestion2.Visible = True Then
                CurrentAnswerHeight = CurrentDimQuestion2.CurrentFloatValue
            End If
        End If

        BackEndValue = ""

        ' Only Regular and QuickShip build a query; the two differ only in the group id.
        Select Case FilterMode
            Case DirectSetFilteringMode.Regular
                BackEndValue = BackEndValue & "SELECT DISTINCT flddesc from Attributes where groupid = 560" & " and attr1 = '" & CurrentAnswerWidth.ToString & "' and attr2 = '" & CurrentAnswerHeight & "' and attr3 = '" & Replace(ano3, "'", "''") & "' and attrvalue = '" & Replace(ano1, "'", "''") & "'"
            Case DirectSetFilteringMode.QuickShip
                BackEndValue = BackEndValue & "SELECT DISTINCT flddesc from Attributes where groupid = 562" & " and attr1 = '" & CurrentAnswerWidth.ToString & "' and attr2 = '" & CurrentAnswerHeight & "' and attr3 = '" & Replace(ano3, "'", "''") & "' and attrvalue = '" & Replace(ano1, "'", "''") & "'"
        End Select


        'fill the temp list to work with
        FillAttributeDataset(BackEndValue, temp)

        ' The method question is checked for Nothing only after the query has run; if it is
        ' missing, the routine stops without changing any list.
        If sLookupQuestion Is Nothing Then Exit Sub
        ' The answer list is captured before hiding, so the inner loop can compare each result row
        ' against every answer the question defines.
        future_answer = sLookupQuestion.Answers
        sLookupQuestion.HideAllAnswers()
        ' "Unanswered" is shown again after hiding, so the list keeps its Unanswered entry
        ' alongside whatever matches.
        sLookupQuestion.Answers.SetVisible(True, "Unanswered")

        If temp Is Nothing = False Then
            'go thru the listcontrol and set visible only what 
            'shows up in the datatable(temp)
            For Each solve1Answer As System.Data.DataRow In temp.Rows
                If solve1Answer Is Nothing Then
                Else
                    'make sure N/A, which is now "None" is not shown
                    If solve1Answer(0).ToString = "N/A" Then
                    Else
                        ' The match is case-insensitive. A row value "abc" matches an answer whose
                        ' BackendName is "ABC", but SetVisible then receives the row's own text
                        ' "abc". Each matching answer in the list causes one SetVisible call.
                        Dim indx As Integer
                        For indx = 0 To future_answer.Count - 1
                            If future_answer.Item(indx).BackendName.ToUpper = solve1Answer.Item(0).ToString.ToUpper Then
                                sLookupQuestion.Answers.SetVisible(True, solve1Answer(0).ToString)
                            End If
                        Next
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reveals the standard glazing type answers whose codes appear in attr2 of group 561 (Regular)
    ''' or 563 (QuickShip) for the lookup code. The choice therefore depends on dimensions, unit
    ''' type, glass family and glazing method together.
    ''' </summary>
    Private Sub PanelToSizeFilteringDirectSetGlazingType(ByVal sourcewindow As WeltaRia.Window, ByVal FilterMode As DirectSetFilteringMode, Optional ByVal isSidelite As Boolean = True)
        'declare local variables
        Dim GroupName As String = ""
        Dim AnswerName As String = ""
        Dim ThermoCode As String = ""
        Dim ThermoQuestion As WeltaRia.Question = Nothing
        Dim future_answer As WeltaRia.AnswerList
        Dim age As Integer

        'create temp list of answers for filtering
        Dim temp As System.Data.DataTable = Nothing
        'set default question name
        If isSidelite Then
            GroupName = qgSIDELITEPANEL
            AnswerName = "Sidelite Standard Glazing Type"
        Else
            GroupName = qgDOORPANEL
            AnswerName = "Standard Glazing Type"
        End If
        ThermoQuestion = GetQuestion(sourcewindow, GroupName, AnswerName)


        ThermoCode = ""
        ' Any exception while building the lookup code is swallowed and ThermoCode keeps its
        ' initial value, so the query below still runs.
        Try
            ThermoCode = PanelToSizeFilteringDirectSet_GenerateLookupCode(sourcewindow, FilterMode, isSidelite)
        Catch ex As Exception

        End Try

        Dim BackEndValue As String = ""
        Select Case FilterMode
            Case DirectSetFilteringMode.Regular
                ' The lookup code is matched as one whole string in attr1, so width text, height
                ' text, unit type, family and method must all equal a stored key. An example key
                ' is '13.5::79.3125::U::F::M'.
                BackEndValue = BackEndValue & "SELECT DISTINCT attr2 from Attributes where groupid = 561" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "'"
            Case DirectSetFilteringMode.QuickShip
                BackEndValue = BackEndValue & "SELECT DISTINCT attr2 from Attributes where groupid = 563" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "'"
        End Select


        'fill the temp list to work with
        FillAttributeDataset(BackEndValue, temp)
        ' This follows the same hide-then-reveal pattern as the glazing method filter: the list is
        ' captured, everything is hidden, "Unanswered" is restored, and then the matches are
        ' shown.
        future_answer = ThermoQuestion.Answers
        ThermoQuestion.HideAllAnswers()
        ThermoQuestion.Answers.SetVisible(True, "Unanswered")

        If temp Is Nothing = False Then
            'go thru the listcontrol and set visible only what 
            'shows up in the datatable(temp)
            For Each solve2Answer As System.Data.DataRow In temp.Rows
                If solve2Answer Is Nothing Then
                Else
                    'make sure N/A, which is now "None" is not shown
                    If solve2Answer(0).ToString = "N/A" Then
                    Else
                        For age = 0 To future_answer.Count - 1
                            If future_answer.Item(age).BackendName.ToUpper = solve2Answer.Item(0).ToString.ToUpper Then
                                ThermoQuestion.Answers.SetVisible(True, solve2Answer(0).ToString)
                            End If
                        Next
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reveals the energy glass answers allowed for the lookup code, the chosen glazing type
    ''' (attr2) and the chosen glass strength (attr3), reading attrValue from group 561 or 563.
    ''' Because both the type and the strength answers are read at call time, this filter reflects
    ''' them only once they have been chosen.
    ''' </summary>
    Private Sub PanelToSizeFilteringDirectSetEnergy(ByVal sourcewindow As WeltaRia.Window, ByVal FilterMode As DirectSetFilteringMode, Optional ByVal isSidelite As Boolean = True)
        'declare local variables
        Dim GroupName As String = ""
        Dim AnswerName As String = ""
        Dim AnswerName2 As String = ""
        Dim AnswerName3 As String = ""
        Dim NoHeatGainGlassQuestion As WeltaRia.Question = Nothing
        Dim future_answer As WeltaRia.AnswerList
        Dim age As Integer


        'create temp list of answers for filtering
        Dim temp As System.Data.DataTable = Nothing
        'set default question name
        If isSidelite Then
            GroupName = qgSIDELITEPANEL
            AnswerName = "Sidelite Standard Glazing Type"
            AnswerName2 = qSIDELITEGLASS_STRENGTH
            AnswerName3 = "Sidelite Energetic Glass"
        Else
            GroupName = qgDOORPANEL
            AnswerName = "Standard Glazing Type"
            AnswerName2 = qDOORPANELGLASS_STRENGTH
            AnswerName3 = "Energetic Glass"

        End If
        ' Although it is named NoHeatGainGlassQuestion, this holds the standard glazing type
        ' question, and its answer feeds attr2.
        NoHeatGainGlassQuestion = GetQuestion(sourcewindow, GroupName, AnswerName)
        Dim GlassStrength As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, AnswerName2)
        Dim GlassEnergyQuestion As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, AnswerName3)

        Dim ThermoCode As String = ""
        Try
            ThermoCode = PanelToSizeFilteringDirectSet_GenerateLookupCode(sourcewindow, FilterMode, isSidelite)
        Catch ex As Exception
        End Try
        ' Both keys default to "UNANSWERED", so a missing or unanswered question still yields a
        ' complete WHERE clause with that literal in place.
        Dim GlassStrengththermo As String = "UNANSWERED"
        Dim NoQuestionStrength As String = "UNANSWERED"
        If NoHeatGainGlassQuestion Is Nothing = False Then
            If NoHeatGainGlassQuestion.CurrentAnswer Is Nothing = False Then
                NoQuestionStrength = NoHeatGainGlassQuestion.CurrentAnswerBackendName
            End If
        End If
        If GlassStrength Is Nothing = False Then
            If GlassStrength.CurrentAnswer Is Nothing = False Then
                GlassStrengththermo = GlassStrength.CurrentAnswerBackendName
            End If
        End If
        Dim BackEndValue As String = ""
        Select Case FilterMode
            Case DirectSetFilteringMode.Regular
                BackEndValue = BackEndValue & "SELECT DISTINCT attrValue from Attributes where groupid = 561" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "' and attr2 = '" & Replace(NoQuestionStrength, "'", "''") & "' and attr3 = '" & Replace(GlassStrengththermo, "'", "''") & "'"
            Case DirectSetFilteringMode.QuickShip
                BackEndValue = BackEndValue & "SELECT DISTINCT attrValue from Attributes where groupid = 563" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "' and attr2 = '" & Replace(NoQuestionStrength, "'", "''") & "' and attr3 = '" & Replace(GlassStrengththermo, "'", "''") & "'"
        End Select


        'fill the temp list to work with
        FillAttributeDataset(BackEndValue, temp)
        ' The visible list ends as "Unanswered" plus every energy answer whose BackendName matches
        ' a returned attrValue, ignoring case.
        future_answer = GlassEnergyQuestion.Answers
        GlassEnergyQuestion.HideAllAnswers()
        GlassEnergyQuestion.Answers.SetVisible(True, "Unanswered")

        If temp Is Nothing = False Then
            'go thru the listcontrol and set visible only what 
            'shows up in the datatable(temp)
            For Each solve4Answer As System.Data.DataRow In temp.Rows
                If solve4Answer Is Nothing Then
                Else
                    'make sure N/A, which is now "None" is not shown
                    If solve4Answer(0).ToString = "N/A" Then
                    Else
                        For age = 0 To future_answer.Count - 1
                            If future_answer.Item(age).BackendName.ToUpper = solve4Answer.Item(0).ToString.ToUpper Then
                                GlassEnergyQuestion.Answers.SetVisible(True, solve4Answer(0).ToString)
                            End If
                        Next

                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reveals the glass strength answers allowed for the lookup code and the chosen glazing type,
    ''' taken from attr3 of group 561 or 563. This query does not read the energy answer, whereas
    ''' the energy filter reads strength, so strength is narrowed independently of the energy
    ''' choice.
    ''' </summary>
    Private Sub PanelToSizeFilteringDirectSetGlassStrength(ByVal sourcewindow As WeltaRia.Window, ByVal FilterMode As DirectSetFilteringMode, Optional ByVal isSidelite As Boolean = True)
        'declare local variables
        Dim GroupName As String = ""
        Dim AnswerName As String = ""
        Dim AnswerName2 As String = ""
        Dim NoHeatGainGlassQuestion As WeltaRia.Question = Nothing
        Dim future_answer As WeltaRia.AnswerList
        Dim serp_num As Integer

        'create temp list of answers for filtering
        Dim temp As System.Data.DataTable = Nothing
        'set default question name
        If isSidelite Then
            GroupName = qgSIDELITEPANEL
            AnswerName = "Sidelite Standard Glazing Type"
            AnswerName2 = qSIDELITEGLASS_STRENGTH
        Else
            GroupName = qgDOORPANEL
            AnswerName = "Standard Glazing Type"
            AnswerName2 = qDOORPANELGLASS_STRENGTH
        End If
        NoHeatGainGlassQuestion = GetQuestion(sourcewindow, GroupName, AnswerName)
        Dim GlassStrengthQuestion As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, AnswerName2)
        Dim ThermoCode As String = ""
        Try
            ThermoCode = PanelToSizeFilteringDirectSet_GenerateLookupCode(sourcewindow, FilterMode, isSidelite)
        Catch ex As Exception
        End Try
        ' An unanswered or missing glazing type is sent as "UNANSWERED" in attr2.
        Dim FirstThermo As String = "UNANSWERED"
        If NoHeatGainGlassQuestion Is Nothing = False Then
            If NoHeatGainGlassQuestion.CurrentAnswer Is Nothing = False Then
                FirstThermo = NoHeatGainGlassQuestion.CurrentAnswerBackendName
            End If
        End If
        Dim BackEndValue As String = ""
        Select Case FilterMode
            Case DirectSetFilteringMode.Regular
                BackEndValue = BackEndValue & "SELECT DISTINCT attr3 from Attributes where groupid = 561" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "' and attr2 = '" & Replace(FirstThermo, "'", "''") & "'"
            Case DirectSetFilteringMode.QuickShip
                BackEndValue = BackEndValue & "SELECT DISTINCT attr3 from Attributes where groupid = 563" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "' and attr2 = '" & Replace(FirstThermo, "'", "''") & "'"
        End Select


        'fill the temp list to work with
        FillAttributeDataset(BackEndValue, temp)
        ' The matched strengths become the only visible choices besides "Unanswered".
        future_answer = GlassStrengthQuestion.Answers
        GlassStrengthQuestion.HideAllAnswers()
        GlassStrengthQuestion.Answers.SetVisible(True, "Unanswered")

        If temp Is Nothing = False Then
            'go thru the listcontrol and set visible only what 
            'shows up in the datatable(temp)
            For Each solve2Answer As System.Data.DataRow In temp.Rows
                If solve2Answer Is Nothing Then
                Else
                    'make sure N/A, which is now "None" is not shown
                    If solve2Answer(0).ToString = "N/A" Then
                    Else
                        For serp_num = 0 To future_answer.Count - 1
                            If future_answer.Item(serp_num).BackendName.ToUpper = solve2Answer.Item(0).ToString.ToUpper Then
                                GlassStrengthQuestion.Answers.SetVisible(True, solve2Answer(0).ToString)
                            End If
                        Next
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Looks up flddesc for the fully specified glass: the lookup code in attr1, glazing type in
    ''' attr2, glass strength in attr3 and energy glass in attrvalue, from group 561 or 563. It
    ''' changes no question's visibility and only returns the text found.
    ''' </summary>
    Private Function PanelToSizeFilteringDirectSetGetThermoCode(ByVal sourcewindow As WeltaRia.Window, ByVal FilterMode As DirectSetFilteringMode, Optional ByVal isSidelite As Boolean = True) As String
        'declare local variables
        Dim GroupName As String = ""
        Dim AnswerName As String = ""
        Dim AnswerName2 As String = ""
        Dim AnswerName3 As String = ""
        Dim NoHeatGainGlassQuestion As WeltaRia.Question = Nothing
        Dim GlassEnergyQuestion As WeltaRia.Question = Nothing

        Dim ThermoCodefromData As String = ""        'variable for thermocode frm data
        Dim BackEndValue As String = ""

        'set default question name
        If isSidelite Then
            GroupName = qgSIDELITEPANEL
            AnswerName = "Sidelite Standard Glazing Type"
            AnswerName2 = qSIDELITEGLASS_STRENGTH
            AnswerName3 = "Sidelite Energetic Glass"
        Else
            GroupName = qgDOORPANEL
            AnswerName = "Standard Glazing Type"
            AnswerName2 = qDOORPANELGLASS_STRENGTH
            AnswerName3 = "Energetic Glass"
        End If
        NoHeatGainGlassQuestion = GetQuestion(sourcewindow, GroupName, AnswerName)
        Dim GlassStrengthQuestion As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, AnswerName2)
        GlassEnergyQuestion = GetQuestion(sourcewindow, GroupName, AnswerName3)


        Dim ThermoCode As String = ""
        Try
            ThermoCode = PanelToSizeFilteringDirectSet_GenerateLookupCode(sourcewindow, FilterMode, isSidelite)
        Catch ex As Exception
        End Try
        ' GlassStrengthApplied receives the glazing type answer and NoQuestionStrength receives
        ' the energy glass answer. All three default to "UNANSWERED" when their question is
        ' missing or unanswered.
        Dim GlassStrengthApplied As String = "UNANSWERED"
        Dim GlassStrengththermo As String = "UNANSWERED"
        Dim NoQuestionStrength As String = "UNANSWERED"
        If NoHeatGainGlassQuestion Is Nothing = False Then
            If NoHeatGainGlassQuestion.CurrentAnswer Is Nothing = False Then
                GlassStrengthApplied = NoHeatGainGlassQuestion.CurrentAnswerBackendName
            End If
        End If
        If GlassStrengthQuestion Is Nothing = False Then
            If GlassStrengthQuestion.CurrentAnswer Is Nothing = False Then
                GlassStrengththermo = GlassStrengthQuestion.CurrentAnswerBackendName
            End If
        End If
        If GlassEnergyQuestion Is Nothing = False Then
            If GlassEnergyQuestion.CurrentAnswer Is Nothing = False Then
                NoQuestionStrength = GlassEnergyQuestion.CurrentAnswerBackendName
            End If
        End If
        Select Case FilterMode
            Case DirectSetFilteringMode.Regular
                BackEndValue = BackEndValue & "SELECT DISTINCT flddesc from Attributes where groupid = 561" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "' and attr2 = '" & Replace(GlassStrengthApplied, "'", "''") & "' and attr3 = '" & Replace(GlassStrengththermo, "'", "''") & "' and attrvalue = '" & Replace(NoQuestionStrength, "'", "''") & "'"
            Case DirectSetFilteringMode.QuickShip
                BackEndValue = BackEndValue & "SELECT DISTINCT flddesc from Attributes where groupid = 563" & " and attr1 = '" & Replace(ThermoCode, "'", "''") & "' and attr2 = '" & Replace(GlassStrengthApplied, "'", "''") & "' and attr3 = '" & Replace(GlassStrengththermo, "'", "''") & "' and attrvalue = '" & Replace(NoQuestionStrength, "'", "''") & "'"
        End Select

        'fill the temp list to work with
        Dim temp As System.Data.DataTable = Nothing
        FillAttributeDataset(BackEndValue, temp)
        If temp Is Nothing = False Then
            'go thru the listcontrol and set visible only what 
            'shows up in the datatable(temp)
            For Each solve5Answer As System.Data.DataRow In temp.Rows
                If solve5Answer Is Nothing = False Then
                    ThermoCodefromData = solve5Answer(0).ToString
                End If
            Next
        End If
        Return ThermoCodefromData
    End Function

    ''' <summary>
    ''' Builds the composite key used as attr1 in the glazing type, strength, energy and code
    ''' lookups. It joins width, height, unit type backend name, glass family backend name and
    ''' glazing method backend name with "::". A hidden or missing dimension contributes "-1", and
    ''' an unanswered question contributes nothing between its separators, so with no dimensions and
    ''' no answers the result is "-1::-1::::::". Unlike the family filter, this has no frame-size
    ''' fallback.
    ''' </summary>
    Private Function PanelToSizeFilteringDirectSet_GenerateLookupCode(ByVal sourcewindow As WeltaRia.Window, ByVal FilterMode As DirectSetFilteringMode, Optional ByVal isSidelite As Boolean = True) As String
        'declare local variables
        Dim GroupName As String = ""
        Dim QuestionName As String = ""
        Dim QuestionName2 As String = ""
        Dim DimensionName As String = ""
        Dim DimensionName2 As String = ""
        Dim result As String = ""
        Dim w_dim_value As Single = -1
        Dim h_dim_value As Single = -1
        Dim currentQuestion As WeltaRia.Question = Nothing
        Dim CurrentDimQuestion As WeltaRia.Question = Nothing
        Dim CurrentDimQuestion2 As WeltaRia.Question = Nothing
        'set default question name
        If isSidelite Then
            GroupName = qgSIDELITEPANEL
            QuestionName = qSIDELITEGLASSFAMILY
            QuestionName2 = "Sidelite Standard Glazing Method"
            DimensionName = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH
            DimensionName2 = qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT
        Else
            GroupName = qgDOORPANEL
            QuestionName = qDOORPANELGLASSFAMILY
            QuestionName2 = "Standard Glazing Method"
            DimensionName = qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH
            DimensionName2 = qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT
        End If
        Dim QuestionUnitType As WeltaRia.Question = GetQuestion(sourcewindow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)
        Dim QuestionPanelGFamily As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, QuestionName)
        Dim QuestionPanelGMethod As WeltaRia.Question = GetQuestion(sourcewindow, GroupName, QuestionName2)
        CurrentDimQuestion = GetQuestion(sourcewindow, GroupName, DimensionName)

        CurrentDimQuestion2 = GetQuestion(sourcewindow, GroupName, DimensionName2)

        'checks for cgx kick out
        If CurrentDimQuestion Is Nothing = False Then
            If CurrentDimQuestion.Visible = True Then
                w_dim_value = CurrentDimQuestion.CurrentFloatValue
            End If
        End If

        If CurrentDimQuestion2 Is Nothing = False Then
            If CurrentDimQuestion2.Visible = True Then
                h_dim_value = CurrentDimQuestion2.CurrentFloatValue
            End If
        End If

        ' Width and height use Single.ToString, so 13.5 gives "13.5" and 79.3125 gives "79.3125";
        ' stored keys must use the same text form to match.
        result = w_dim_value.ToString & "::" & h_dim_value.ToString & "::"
        ' Every caller wraps this function in Try, so any exception while reading these three
        ' answers leaves the caller's code at its initial value.
        If QuestionUnitType.CurrentAnswer Is Nothing = False Then
            result = result & QuestionUnitType.CurrentAnswerBackendName
        End If

        result = result & "::"
        If QuestionPanelGFamily.CurrentAnswer Is Nothing = False Then
            result = result & QuestionPanelGFamily.CurrentAnswerBackendName
        End If

        result = result & "::"
        If QuestionPanelGMethod.CurrentAnswer Is Nothing = False Then
            result = result & QuestionPanelGMethod.CurrentAnswerBackendName
        End If

        Return result
    End Function

#End Region
    '*End PanelToSize filtering functions'************************************************

End Class
