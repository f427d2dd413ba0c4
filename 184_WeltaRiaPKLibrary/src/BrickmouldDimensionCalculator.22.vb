' Narrows the visible answers of door and sidelite configuration questions (fiberglass slab
' manufacturer, glass size, grille application and pattern) and sets stop types that flag
' questions still left unanswered. Filters query an Attributes table through FillAttributeDataset,
' which caches each result DataTable in PropertyBag under its exact SQL text, so a repeated
' identical query reuses the first result. The answer filters share one sequence: snapshot the
' visible answers, hide everything, re-show "Unanswered", then re-show answers matching query
' rows. Stop-type methods walk from a window or wrapping down through question groups to each
' question. Grille filtering runs the base logic first, clears hidden grille questions, adjusts
' pattern visibility and then counts the visible options.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic


    ''' <summary>
    ''' Leaves visible only those manufacturer answers that were visible before the call and appear
    ''' as flddesc in attribute group 446 rows matching the chosen slab style (attr1), texture
    ''' (attr3), door size (attr2) and any manufacturer returned by PanelToSizeFilterGetSlabManuf.
    ''' Nothing changes unless the slab style question exists and is visible and both the texture
    ''' and manufacturer questions exist.
    ''' </summary>
    Private Sub PanelToSizeFilterFiberglassSlabManufacturer(ByVal sourcewindow As Window, ByVal IsSidelite As Boolean)
        Dim strSQL As String
        Dim strQGName As String = ""
        Dim qManufacturer As Question
        Dim qSlabStyle As Question = Nothing
        Dim qTexture As Question = Nothing
        Dim strDoorSize As String

        ' IsSidelite selects both the question group and the question names below; the door and
        ' sidelite paths are otherwise identical.
        If IsSidelite Then
            strQGName = qgSIDELITEPANEL
        Else
            strQGName = qgDOORPANEL
        End If

        qManufacturer = Nothing
        qSlabStyle = Nothing
        qTexture = Nothing

        strDoorSize = GetDoorSize(sourcewindow, False)
        'get door attributes and filter
        If IsSidelite Then
            If sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qSIDELITEFIBERGLASSSLAB) IsNot Nothing Then
                qSlabStyle = sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qSIDELITEFIBERGLASSSLAB)
            End If
            If sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                qTexture = sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qSIDELITEFIBERGLASSSLABTEXTURE)
            End If
            If sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qSIDELITEFIBERGLASSSLABMANUFACTURER) IsNot Nothing Then
                qManufacturer = sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qSIDELITEFIBERGLASSSLABMANUFACTURER)
            End If
        Else
            If sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qDOORPANELFIBERGLASSSLAB) IsNot Nothing Then
                qSlabStyle = sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qDOORPANELFIBERGLASSSLAB)
            End If
            If sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                qTexture = sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qDOORPANELFIBERGLASSSLABTEXTURE)
            End If
            If sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qDOORPANELFIBERGLASSSLABMANUFACTURER) IsNot Nothing Then
                qManufacturer = sourcewindow.QuestionGroups.Item(strQGName).Questions.Item(qDOORPANELFIBERGLASSSLABMANUFACTURER)
            End If
        End If

        If qSlabStyle IsNot Nothing AndAlso qSlabStyle.Visible Then
            If qTexture IsNot Nothing AndAlso qManufacturer IsNot Nothing Then
                ' The snapshot is taken before hiding, and only answers in it can become visible
                ' again, so this filter can narrow the manufacturer list but never add to it.
                Dim currentanswers As AnswerList = qManufacturer.GetVisibleAnswers 'hold current answers
                qManufacturer.HideAllAnswers()

                ' "Unanswered" is re-shown and the question forced visible, so the question stays
                ' on screen with at least that answer even when no row matches.
                qManufacturer.Answers.SetVisible(True, "Unanswered")
                qManufacturer.Visible = True

                Dim strPart1 As String = ""
                ' A style whose backend name, upper-cased with spaces removed, equals UNANSWERED
                ' adds no condition. Single quotes are doubled, so O'Brien becomes O''Brien inside
                ' the SQL literal.
                If qSlabStyle.CurrentAnswer IsNot Nothing AndAlso qSlabStyle.CurrentAnswerBackendName.ToUpper.Replace(" ", "") <> "UNANSWERED" Then
                    strPart1 = " and attr1 = '" & Replace(qSlabStyle.CurrentAnswerBackendName, "'", "''") & "' "
                End If

                If qTexture.CurrentAnswer IsNot Nothing AndAlso qTexture.CurrentAnswerBackendName.ToUpper.Replace(" ", "") <> "UNANSWERED" Then
                    strPart1 &= " and attr3 = '" & Replace(qTexture.CurrentAnswerBackendName, "'", "''") & "' "
                End If

                ' When a manufacturer is already set, the query can only return that name, so the
                ' visible list shrinks to it plus "Unanswered".
                Dim originalmfgr As String = PanelToSizeFilterGetSlabManuf(sourcewindow, IsSidelite)
                Dim strMfgr As String = ""
                If originalmfgr <> "" Then
                    strMfgr = " and fldDesc = '" & Replace(originalmfgr, "'", "''") & "'"
                End If

                ' Example: style Craftsman, texture unanswered, door size 3068 and no manufacturer
                ' give "... where groupid = 446  and attr1 = 'Craftsman'  and attr2 = '3068' ".
                strSQL = "select distinct flddesc from attributes where groupid = 446 " & strPart1 & " and attr2 = '" & Replace(GetDoorSize(sourcewindow, False), "'", "''") & "' " & strMfgr

                Dim oDT As System.Data.DataTable = Nothing
                FillAttributeDataset(strSQL, oDT)
                If oDT IsNot Nothing Then
                    For Each odr As DataRow In oDT.Rows
                        If odr IsNot Nothing Then
                            Dim index3 As Integer = 0
                            ' Matching ignores case; setting index3 to Count makes the following
                            ' Next pass the upper bound, so the loop ends after the first match.
                            For index3 = 0 To currentanswers.Count - 1
                                If currentanswers.Item(index3).BackendName.ToUpper = odr.Item(0).ToString.ToUpper Then
                                    qManufacturer.Answers.SetVisible(True, odr.Item(0).ToString)
                                    index3 = currentanswers.Count
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If    'If qSlabStyle IsNot Nothing AndAlso qSlabStyle.Visible Then
    End Sub

    ''' <summary>
    ''' Returns the last window in the set whose product type is PGDG, PGSH, DoorWindow or
    ''' GarageDoor, because the loop keeps going after a match; returns Nothing when no window
    ''' matches.
    ''' </summary>
    Private Function GetMainPanel(ByVal oWS As Windowset) As Window
        Dim mainPanel As Window = Nothing

        For Each oWin As Window In oWS.Windows
            Select Case oWin.ProductType
                Case ProductTypes.PGDG, ProductTypes.PGSH, ProductTypes.DoorWindow, ProductTypes.GarageDoor
                    mainPanel = oWin
            End Select
        Next

        Return mainPanel
    End Function

    ''' <summary>
    ''' Each Answer-type dimension is first set Green and becomes NA only when it is visible or
    ''' marked eNA and its current answer displays as a single space. Question groups then get the
    ''' question-level rule with NA as the flag.
    ''' </summary>
    Private Sub SetWindowStopType(ByVal oW As Window)
        Dim oSTNA As StopTypeEnum = StopTypeEnum.NA
        For Each dim1 As Dimension In oW.Dimensions
            If dim1.QuestionType = QuestionTypes.Answer Then
                dim1.StopType = StopTypeEnum.Green
                If dim1.Visible Or dim1.CommonLogicValue = CommonLogicValues.eNA Then
                    If dim1.CurrentAnswer IsNot Nothing AndAlso dim1.CurrentAnswer.DisplayName = " " Then
                        dim1.StopType = oSTNA
                    End If
                End If
            End If
        Next

        For Each qg As QuestionGroup In oW.QuestionGroups
            SetQuestionGroupStopType(qg, oSTNA)
        Next
    End Sub

    Private Sub SetQuestionGroupStopType(ByVal oQG As QuestionGroup, ByVal oStop As CommonLibrary.StopTypeEnum)
        For Each oQues As Question In oQG.Questions
            SetQuestionStopType(oQues, oStop)
        Next
    End Sub

    ''' <summary>
    ''' The question is reset to Green and gets oStop only when it is visible or eNA, is an Answer
    ''' or Dimension question, offers a real choice and is currently on "Unanswered". A real choice
    ''' means two or more visible answers, or exactly one visible answer while "Unanswered" is
    ''' missing or hidden.
    ''' </summary>
    Private Sub SetQuestionStopType(ByVal oQ As Question, ByVal oStop As CommonLibrary.StopTypeEnum)
        'This sub will set the question stop type based on the following rules
        ' 1. The question is visible OR NA (regardless of #Answers), 
        oQ.StopType = StopTypeEnum.Green
        If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.eNA Then
            If oQ.QuestionType = QuestionTypes.Answer Or oQ.QuestionType = QuestionTypes.Dimension Then
                Dim setQuesStopType As Boolean = False
                ' Examples: visible {Unanswered, Oak} gives a count of 2, so the question is
                ' flagged. Visible {Oak} with Unanswered hidden is flagged only if the current
                ' answer is still Unanswered. Visible {Unanswered} alone stays Green.
                If oQ.VisibleAnswerCount < 2 Then
                    If oQ.VisibleAnswerCount = 1 Then
                        If (oQ.Answers("Unanswered") IsNot Nothing AndAlso Not oQ.Answers("Unanswered").Visible) Or oQ.Answers("Unanswered") Is Nothing Then
                            setQuesStopType = True
                        End If
                    End If
                Else
                    setQuesStopType = True
                End If
                ' AndAlso short-circuits, so BackendName is read only when CurrentAnswer is not
                ' Nothing.
                If setQuesStopType And oQ.CurrentAnswer IsNot Nothing AndAlso oQ.CurrentAnswer.BackendName = "Unanswered" Then
                    oQ.StopType = oStop
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the question-level rule with NA to every group of the wrapping; unlike
    ''' SetWindowStopType, there is no dimension pass.
    ''' </summary>
    Private Sub SetWrappingStopType(ByVal SourceWrap As MIREVELWrapping)
        Dim oSTNA As StopTypeEnum = StopTypeEnum.NA

        For Each qg As QuestionGroup In SourceWrap.QuestionGroups
            SetQuestionGroupStopType(qg, oSTNA)
        Next

    End Sub

    ''' <summary>
    ''' The whole method is timed by a performance counter that is stopped at the end, when one was
    ''' created.
    ''' </summary>
    Public Overrides Sub GrilleAppAndPatternFiltering(ByVal SourceWindow As WeltaRia.AWindow)
        Dim OrderPerform As CommonLibrary.ParadigmPerformance = CreateStartPerformanceCounter(SourceWindow, "PK210 - GrilleAppAndPatternFiltering", "")
        Dim PatVisible As Boolean = SourceWindow.GrilleQuestionGroup.GrillePatternQuestion.Visible
        Dim AppVisible As Boolean = SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion.Visible

        MyBase.GrilleAppAndPatternFiltering(SourceWindow)

        If SourceWindow IsNot Nothing AndAlso SourceWindow.Grilleapp IsNot Nothing Then
            ' Grille questions hidden by the base logic are cleared so they keep no old value:
            ' measurements become -1, strings become empty, and other questions return to
            ' "Unanswered" when they have one.
            For Each ques As Question In SourceWindow.Grilleapp.Questions
                If ques IsNot Nothing AndAlso ques.Visible = False Then
                    If ques.QuestionType = QuestionTypes.Measurement Then
                        ques.CurrentFloatValue = -1
                    ElseIf ques.QuestionType = QuestionTypes.[String] Then
                        ques.CurrentStringValue = ""
                    ElseIf ques.Answers("Unanswered") IsNot Nothing Then
                        ques.CurrentAnswer = ques.Answers("Unanswered")
                    End If
                End If

            Next
        End If

        PatVisible = SourceWindow.GrilleQuestionGroup.GrillePatternQuestion.Visible
        AppVisible = SourceWindow.GrilleQuestionGroup.GrilleTypeQuestion.Visible

        ' When GAI is 0, every pattern with a nonzero GPI is hidden. A pattern with GPI 0 is
        ' applied to the window only while the window's current pattern has a nonzero GPI.
        If SourceWindow.Grilleapp IsNot Nothing AndAlso SourceWindow.Grilleapp.GAI = 0 Then
            For Each GrillePattern As AGrillePattern In SourceWindow.AllGrillePatterns
                If GrillePattern.GPI <> 0 Then
                    ' this check is needed to  remove patterns that cannot be applied to window
                    GrillePattern.Visible = False
                ElseIf SourceWindow.Grillepattern IsNot Nothing AndAlso SourceWindow.Grillepattern.GPI <> 0 Then
                    SourceWindow.GrilleEngine.ApplyGrillePatternToWindow(SourceWindow, GrillePattern)
                End If
            Next
        End If
        ' When GAI is 10, only patterns with GPI 0 stay visible. Such a pattern is applied when
        ' the window has no pattern or its pattern's GPI is nonzero, and only if a grille engine
        ' exists.
        If SourceWindow.Grilleapp IsNot Nothing AndAlso SourceWindow.Grilleapp.GAI = 10 Then
            For Each GrillePattern As AGrillePattern In SourceWindow.AllGrillePatterns
                If GrillePattern.GPI = 0 Then ' makes the none pattern visible
                    GrillePattern.Visible = True
                    ' if the pattern is NONE then we still needed to applied to the window
                    If SourceWindow.Grillepattern Is Nothing OrElse SourceWindow.Grillepattern.GPI <> 0 Then
                        If SourceWindow.GrilleEngine IsNot Nothing Then
                            SourceWindow.GrilleEngine.ApplyGrillePatternToWindow(SourceWindow, GrillePattern)
                        End If
                    End If
                Else
                    GrillePattern.Visible = False
                End If
            Next
        End If

        ' The visible grille application and pattern counts go to StopGrillUnanswered. Any
        ' exception it throws is swallowed, so the performance counter below is still stopped.
        Dim count1 As Integer = 0
        Dim count2 As Integer = 0
        'Count how many visible grilletypes and grillepatterns,

        For Each gapp As AGrilleApp In SourceWindow.AllGrilleApps
            If gapp.Visible Then
                count1 += 1
            End If
        Next

        For Each gPat As AGrillePattern In SourceWindow.AllGrillePatterns
            If gPat.Visible Then
                count2 += 1
            End If
        Next

        Try
            StopGrillUnanswered(SourceWindow, count1, count2)
        Catch ex As Exception

        End Try

        If OrderPerform IsNot Nothing Then OrderPerform.Stop()
    End Sub

    ''' <summary>
    ''' After the base logic, the "Unanswered" answer of every grille question that has answers is
    ''' given a single-space display name. Stop types are then recomputed with NA as the flag,
    ''' because display names change before the question changes.
    ''' </summary>
    Public Overrides Sub BeforeGrilleAppQuestionChangeLogic(ByVal NewQuestion As WeltaRia.Question, ByVal OldQuestion As WeltaRia.Question, ByVal grilleapp As WeltaRia.AGrilleApp)
        MyBase.BeforeGrilleAppQuestionChangeLogic(NewQuestion, OldQuestion, grilleapp)

        For Each Ques As WeltaRia.Question In grilleapp.Questions
            If Ques.Answers.Count > 0 Then
                Dim ans As WeltaRia.Answer = Ques.Answers("Unanswered")
                If ans IsNot Nothing Then
                    ans.DisplayName = " "
                End If
            End If
        Next

        For Each ques As WeltaRia.Question In grilleapp.Questions
            SetQuestionStopType(ques, ZALDETIA.CommonLibrary.StopTypeEnum.NA)
        Next
    End Sub

    ''' <summary>
    ''' Reads AttrValue rows from attribute group 24 for the current door size. isDoor picks the
    ''' door panel or sidelite glass size question, and the method returns at once when that
    ''' question is missing.
    ''' </summary>
    Public Sub GlassSizeFilterBySlabSize(ByRef window As WeltaRia.Window, ByVal isDoor As Boolean)
        Dim lastSlabLetter As String = "C"
        Dim attribGroupID As Integer = 24
        Dim sqlStatement As New System.Text.StringBuilder
        Dim oDT As System.Data.DataTable = Nothing
        Dim sDoorSize As String
        Dim currentAnswers As AnswerList
        Dim sDoorPerformance As ParadigmPerformance

        '1.0. Get the glass size question
        Dim qSize As Question
        If isDoor Then
            qSize = window.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSSIZE)
        Else
            qSize = window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSSIZE)
        End If

        '2 validate
        If qSize Is Nothing Then Return

        If window.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qgUNITTYPE) IsNot Nothing Then
            If window.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qgUNITTYPE).CurrentAnswerBackendName <> "Complete Unit" Then
                lastSlabLetter = lastSlabLetter & "' OR Attr3 = 'R"
            End If
        End If

        ' The door size is the only value that varies in this query, so results are cached per
        ' door size by FillAttributeDataset.
        sDoorSize = GetDoorSize(window, False)

        '3 Build glass size filter SQL by door size
        sqlStatement.Append("SELECT AttrValue FROM Attributes")
        sqlStatement.Append(" WHERE ")
        ' Example: door size 3068 gives "SELECT AttrValue FROM Attributes WHERE Attr1 = '3068' AND
        ' GroupID = 24".
        sqlStatement.Append("Attr1 = '" & Replace(sDoorSize, "'", "''") & "'")
        sqlStatement.Append(" AND ")
        sqlStatement.Append("GroupID = " & attribGroupID)

        ' Only the query is timed; a cached result returns without reaching the database.
        sDoorPerformance = CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - GlassSizeFilterBySlabSize")

        FillAttributeDataset(sqlStatement.ToString, oDT)

        If sDoorPerformance IsNot Nothing Then sDoorPerformance.Stop()

        '4 REMOVE OR ADD Glass Size based on
        'Get Goods Currently answers
        currentAnswers = qSize.GetVisibleAnswers

        'Empty Questions
        qSize.HideAllAnswers()
        '5 Add Unanswered back
        qSize.Answers.SetVisible(True, "Unanswered")

        '6 Add Glass Sizes found to answers
        If oDT IsNot Nothing Then
            For Each odr As DataRow In oDT.Rows
                If odr IsNot Nothing Then
                    currentAnswers.SetVisible(True, odr.Item("AttrValue"))
                End If
            Next
        End If

        '7. Hide Unanswered when fewer than three answers are visible
        If qSize.GetVisibleAnswers.Count < 3 Then
            ' Example: Unanswered plus one size makes 2 visible, so Unanswered is hidden and one
            ' choice remains. Unanswered plus two sizes makes 3, so Unanswered stays.
            qSize.Answers.SetVisible(False, "Unanswered")
        End If

    End Sub

    ''' <summary>
    ''' Reads PropertyBag first, keyed by the SQL text. On a miss, or when the cached object is not
    ''' a DataTable, it runs the query through PKDataAccess, takes the first table, and caches it
    ''' under the same key. A cached Nothing counts as a miss, so a query that returned no tables
    ''' runs again next time.
    ''' </summary>
    Private Sub FillAttributeDataset(ByVal strSQL As String, ByRef oDT As System.Data.DataTable)
        Dim bPullFromDB As Boolean = True
        Dim oData As Object = GetDataSet(strSQL)
        'check object for null
        If Not IsNothing(oData) Then
            Try
                ' A cached object of another type makes DirectCast throw InvalidCastException,
                ' which is caught so the code falls through to the database.
                oDT = DirectCast(oData, DataTable)
                bPullFromDB = False
            Catch ex As Exception
                'Do nothing continue and get oDT from database
            End Try

        End If
        If bPullFromDB Then
            Dim datac As New PKDataAccess(Me)
            Dim oDS As DataSet

            ' When the DataSet is Nothing or has no tables, oDT keeps the value the caller passed
            ' in; callers here pass Nothing.
            oDS = datac.ExecuteQuery(strSQL)
            If Not oDS Is Nothing Then
                If oDS.Tables.Count > 0 Then
                    oDT = oDS.Tables(0)
                End If
            End If

            ' The key is the exact SQL string, so queries that differ only in spacing or case are
            ' cached separately.
            AddToPropertyBag(PropertyBag, strSQL, oDT)

        End If


    End Sub

    ''' <summary>
    ''' Returns the cached object for the SQL text, or Nothing when it is absent or PropertyBag is
    ''' Nothing.
    ''' </summary>
    Private Function GetDataSet(ByVal Model As String) As Object
        GetDataSet = FindProperty(PropertyBag, Model)
    End Function

    ''' <summary>
    ''' Overwrites an existing key instead of calling Add, which would throw ArgumentException on a
    ''' duplicate key; a Nothing key still makes Hashtable throw.
    ''' </summary>
    Public Sub AddToPropertyBag(ByVal APropertyBag As Collections.Hashtable, ByVal Key As Object, ByVal Value As Object)
        If APropertyBag.Contains(Key) Then
            APropertyBag(Key) = Value
        Else
            APropertyBag.Add(Key, Value)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the bag is Nothing; the Hashtable indexer also returns Nothing for a
    ''' missing key.
    ''' </summary>
    Public Function FindProperty(ByVal APropertyBag As Collections.Hashtable, ByVal FindKey As Object) As Object
        Dim returnValue As Object = Nothing
        If Not IsNothing(APropertyBag) Then
            returnValue = APropertyBag(FindKey)
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Narrows the door panel glass size question to Attr2 values in attribute group 26 whose Attr1
    ''' names a slab material offered by the window's slab style questions and whose Attr3 matches
    ''' the unit-type letter. isDoor decides only which group's slab questions supply the material
    ''' names; the glass size question always comes from the door panel group.
    ''' </summary>
    Public Sub GlassSizeFilterDoorMaterial(ByRef window As WeltaRia.Window, ByVal isDoor As Boolean)
        Dim DoorMaterial As String = ""
        Dim lastSlabLetter As String = "C"
        Dim EmptyAnswer As Boolean = True
        Dim attribGroupID As Integer = 26
        Dim sqlStatement As New System.Text.StringBuilder
        Dim oDT As System.Data.DataTable = Nothing

        '1.0. Get the glass size question
        If window.QuestionGroups.Item(qgDOORPANEL) IsNot Nothing Then
            Dim qSize As Question = window.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELGLASSSIZE)

            'If Polymarine, Sync slab sizes to Slab size - no need to add restrictions
            If qSize IsNot Nothing AndAlso window.ProductType = ProductTypes.PolyMarine Then
                qSize.HideAllAnswers()
                qSize.CurrentAnswer = qSize.Answers("Unanswered")
                qSize.Visible = False
                Return
            End If

            If qSize Is Nothing Then Return

            Dim qDoorSlabType As Question
            Dim qFrpType1 As Question
            Dim qFrpType2 As Question

            If isDoor Then
                ' only for doors
                If window.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELSTEELSLAB) IsNot Nothing Then
                    qDoorSlabType = window.QuestionGroups.Item(qgDOORPANEL).Questions.Item(qDOORPANELSTEELSLAB)
                    DoorMaterial = "Steel Door Slab"
                    EmptyAnswer = False
                End If

                If window.QuestionGroups.Item(qgDOORPANEL).Questions.Item("Fiberglass Smooth Slab Style") IsNot Nothing Then
                    qFrpType1 = window.QuestionGroups.Item(qgDOORPANEL).Questions.Item("Fiberglass Smooth Slab Style")
                    ' Each material after the first is prefixed with "' OR Attr1 ='". With steel
                    ' and smooth present, DoorMaterial becomes Steel Door Slab' OR Attr1
                    ' ='Fiberglass Smooth Slab, which the WHERE clause below turns into (Attr1 =
                    ' 'Steel Door Slab' OR Attr1 ='Fiberglass Smooth Slab').
                    If Not EmptyAnswer Then DoorMaterial = DoorMaterial & "' OR Attr1 ='"
                    EmptyAnswer = False
                    DoorMaterial = DoorMaterial & "Fiberglass Smooth Slab"
                End If

                If window.QuestionGroups.Item(qgDOORPANEL).Questions.Item("Fiberglass Wood Grain Slab Style") IsNot Nothing Then
                    qFrpType2 = window.QuestionGroups.Item(qgDOORPANEL).Questions.Item("Fiberglass Wood Grain Slab Style")
                    If Not EmptyAnswer Then DoorMaterial = DoorMaterial & "' OR Attr1 ='"
                    DoorMaterial = DoorMaterial & "Fiberglass Wood  Slab"
                End If
            Else
                Dim Smallsize As Boolean = False
                ' A sidelite 24 or more wide takes the door slab names, as in SlabStyleFilterByDoor.
                If window.Width >= 24 Then Smallsize = True
                ' only for sidelites
                If window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITESTEELSLAB) IsNot Nothing Then
                    qDoorSlabType = window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item(qSIDELITESTEELSLAB)
                    If Smallsize Then
                        DoorMaterial = "Steel Door Slab"
                    Else
                        DoorMaterial = "Steel Sidelite Slab"
                    End If
                    EmptyAnswer = False
                End If

                If window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item("Fiberglass Smooth Sidelite Style") IsNot Nothing Then
                    qFrpType1 = window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item("Fiberglass Smooth Sidelite Style")
                    If Not EmptyAnswer Then DoorMaterial = DoorMaterial & "' OR Attr1 ='"
                    EmptyAnswer = False
                    If Smallsize Then
                        DoorMaterial = DoorMaterial & "Fiberglass Smooth Slab"
                    Else
                        DoorMaterial = DoorMaterial & "Fiberglass Smooth Sidelite"
                    End If
                End If

                If window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item("Fiberglass Wood Grain Sidelite") IsNot Nothing Then
                    qFrpType2 = window.QuestionGroups.Item(qgSIDELITEPANEL).Questions.Item("Fiberglass Wood Grain Sidelite")
                    If Not EmptyAnswer Then DoorMaterial = DoorMaterial & "' OR Attr1 ='"
                    If Smallsize Then
                        DoorMaterial = DoorMaterial & "Fiberglass Wood  Slab"
                    Else
                        DoorMaterial = DoorMaterial & "Fiberglass Wood  Sidelite"
                    End If
                End If
            End If

            ' Any unit type other than "Complete Unit" widens the letter filter so rows marked R
            ' match as well as rows marked C.
            If window.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qgUNITTYPE) IsNot Nothing Then
                If window.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qgUNITTYPE).CurrentAnswerBackendName <> "Complete Unit" Then
                    lastSlabLetter = lastSlabLetter & "' OR Attr3 = 'R"
                End If
            End If
            'Build attribute filter by last letter
            sqlStatement.Append("SELECT Attr2 FROM Attributes")
            sqlStatement.Append(" WHERE ")
            ' When none of the slab questions exist, DoorMaterial stays empty and the clause is
            ' (Attr1 = '').
            sqlStatement.Append("(Attr1 = '" & DoorMaterial & "')")
            sqlStatement.Append(" AND ")
            ' For a complete unit this yields (Attr3 = 'C'). Otherwise lastSlabLetter carries its
            ' own quotes and the text becomes (Attr3 = 'C' OR Attr3 = 'R').
            sqlStatement.Append("(Attr3 = '" & lastSlabLetter & "')")
            sqlStatement.Append(" AND ")
            sqlStatement.Append("GroupID = " & attribGroupID)

            '4. Get Filtered Drivers questions information
            FillAttributeDataset(sqlStatement.ToString, oDT)

            '5 REMOVE OR ADD Glass Size based on
            'Get Goods Currently answers
            Dim currentAnswers As WeltaRia.AnswerList = qSize.GetVisibleAnswers

            'Empty Questions
            qSize.HideAllAnswers()
            '5 Add Unanswered back
            qSize.Answers.SetVisible(True, "Unanswered")

            '6 Add Glass Sizes found to answers
            If oDT IsNot Nothing Then
                For Each odr As DataRow In oDT.Rows
                    If odr IsNot Nothing Then
                        ' The comparison ignores case and has no early exit, so SetVisible runs
                        ' once for each matching snapshot entry.
                        For index3 As Integer = 0 To currentAnswers.Count - 1
                            If UCase(currentAnswers(index3).BackendName) = UCase(odr("Attr2")) Then
                                qSize.Answers.SetVisible(True, odr("Attr2"))
                            End If
                        Next
                    End If
                Next
            End If

            '7. Hide Unanswered when fewer than three answers are visible
            If qSize.GetVisibleAnswers.Count < 3 Then
                ' Example: if only one size matches, Unanswered plus that size make 2 visible, so
                ' Unanswered is hidden and the single size remains.
                qSize.Answers.SetVisible(False, "Unanswered")
            End If
        End If
    End Sub

End Class
