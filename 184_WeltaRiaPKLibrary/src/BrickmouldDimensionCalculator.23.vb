' Narrows the visible answers of door-panel and sidelite-panel questions for glass size, glass
' name and slab style, using rows read from an Attributes table through FillAttributeDataset. Each
' public routine works the same way. It picks its questions from the door or sidelite question
' group and builds a SQL WHERE clause from current answers, the unit type and a fixed GroupID (25,
' 26 or 27). It then hides the answers and re-shows only those that match the returned rows. The
' size and slab-style filters first capture the answers that were visible before hiding, so they
' only narrow what earlier filtering left. GlassNameFilter reads which glass-size answers are
' currently visible, so its result depends on how the size question was filtered before it runs.
' The glass size, glass name and steel slab filters all end the same way: they keep "Unanswered"
' visible only while at least two real answers remain.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Constants"

#End Region

#Region "GLASS NAME FILTER BY GLASS SIZE"

    ''' <summary>
    ''' Restricts the glass size answers to the sizes the Attributes table (group 27) lists for the
    ''' selected glass name or names within the current glass family. For a door, it takes the first
    ''' visible panel question whose backend name contains "Glass Name" or "Select Name". For a
    ''' sidelite, it collects every such visible question, because the sidelite path joins all
    ''' answered names into one OR condition.
    ''' </summary>
    Public Sub GlassSizeFilterGlassName(ByRef window As Window, ByVal isDoor As Boolean)
        Dim doorPanelGlassNameQuestion As Question = Nothing
        Dim glassSizeQuestion As Question = Nothing
        Dim glassFamilyQuestion As Question = Nothing
        ' Holds every visible sidelite name question; stays empty on the door path.
        Dim collSideliteGlassName As New QuestionList

        ' Tells whether a name is already in glassProductLine, so that later names are prefixed
        ' with the OR separator.
        Dim firstRun As Boolean = True
        Dim glassProductLine As String = ""
        ' Attr3 value used in the unit-type condition; widened below to also accept 'R' when the
        ' unit is not a complete unit.
        Dim unitAttributetype As String = "C"
        ' Attributes group whose rows pair a glass name (AttrValue) with a "family, size" text
        ' (Attr1).
        Dim groupId As Integer = 27

        Dim sQuery As New System.Text.StringBuilder

        Dim attributeDataSet As DataTable = Nothing

        If isDoor = True Then
            glassSizeQuestion = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE)
            For Each panelQuestion As Question In window.QuestionGroups(qgDOORPANEL).Questions
                If panelQuestion.Visible = True And panelQuestion.BackendName.Contains("Glass Name") Then
                    doorPanelGlassNameQuestion = panelQuestion
                    Exit For
                ElseIf panelQuestion.Visible = True And panelQuestion.BackendName.Contains("Select Name") Then
                    doorPanelGlassNameQuestion = panelQuestion
                    Exit For
                End If
            Next
            glassFamilyQuestion = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY)
        Else ' issidelite
            glassSizeQuestion = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE)
            For Each panelQuestion As Question In window.QuestionGroups(qgSIDELITEPANEL).Questions
                If panelQuestion.Visible = True And panelQuestion.BackendName.Contains("Glass Name") Then
                    collSideliteGlassName.Add(panelQuestion)
                ElseIf panelQuestion.Visible = True And panelQuestion.BackendName.Contains("Select Name") Then
                    collSideliteGlassName.Add(panelQuestion)
                End If
            Next
            glassFamilyQuestion = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY)
        End If

        ' Without a name question, a size question and a family question there is nothing to
        ' filter against, so the routine returns and leaves every answer as it was.
        If (doorPanelGlassNameQuestion Is Nothing And collSideliteGlassName.Count = 0) Or glassSizeQuestion Is Nothing Or glassFamilyQuestion Is Nothing Then
            If Not glassSizeQuestion Is Nothing Then
                Dim glassNameQuestion As Question
                If isDoor Then
                    glassNameQuestion = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY)
                Else
                    glassNameQuestion = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY)
                End If
            End If
            Exit Sub
        End If

        If (Not window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) Is Nothing) Then
            If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName = "Complete Unit" Then
                ' Nothing to do here
            Else
                ' The appended text closes the first literal and opens a second one. The clause
                ' built later therefore reads (Attr3 = 'C' OR Attr3 = 'R') for any unit type other
                ' than "Complete Unit", while a complete unit matches only 'C'.
                unitAttributetype = unitAttributetype & "' OR Attr3 = 'R"
            End If
        End If

        If isDoor Then
            ' If(..., "") turns a Nothing answer into an empty string, which the check below
            ' treats as nothing to filter on. Doubling single quotes keeps an apostrophe inside
            ' the literal.
            glassProductLine = If(doorPanelGlassNameQuestion.CurrentAnswerBackendName, "").Replace("'", "''")
        Else
            Dim i As Integer
            For i = 0 To collSideliteGlassName.Count - 1
                ' Sidelite names still "Unanswered" are skipped. When several are answered, all
                ' of them are joined into glassProductLine.
                If collSideliteGlassName.Item(i).CurrentAnswerBackendName <> "Unanswered" Then
                    If firstRun = False Then
                        ' Uses the same quote trick as the unit type: answered names A and B give
                        ' A' OR AttrValue ='B, which the WHERE clause turns into (AttrValue = 'A'
                        ' OR AttrValue ='B').
                        glassProductLine = glassProductLine & "' OR AttrValue ='"
                    End If
                    glassProductLine = glassProductLine & If(collSideliteGlassName(i).CurrentAnswerBackendName, "").Replace("'", "''")
                    firstRun = False
                End If
            Next
        End If

        ' A door name still "Unanswered", or no answered sidelite name, leaves the size answers
        ' untouched and runs no query.
        If glassProductLine Is Nothing Or glassProductLine = "Unanswered" Or glassProductLine = "" Then
            Exit Sub
        End If

        sQuery.Append("SELECT Attr1 FROM Attributes")
        sQuery.Append(" WHERE ")
        sQuery.Append("(Attr3 = '" & unitAttributetype & "')")
        sQuery.Append(" AND ")
        ' Each name had its single quotes doubled above, so an apostrophe stays inside the SQL literal.
        sQuery.Append("(AttrValue = '" & glassProductLine & "')")
        sQuery.Append(" AND ")
        sQuery.Append("GroupID = " & groupId)

        ' Times the query; CreateStartPerformanceCounter can hand back Nothing, hence the guard
        ' before Stop.
        Dim perfCounter As ParadigmPerformance = CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - GlassSizeFilterGlassName")
        FillAttributeDataset(sQuery.ToString(), attributeDataSet)
        If Not perfCounter Is Nothing Then
            perfCounter.Stop()
        End If

        ' The sizes visible before this call are captured before hiding. Only these can be shown
        ' again, so the result is the intersection of the earlier visible sizes and the table
        ' rows.
        Dim glassSizeAnswers As AnswerList = glassSizeQuestion.GetVisibleAnswers
        glassSizeQuestion.HideAllAnswers()
        ' "Unanswered" is always re-shown here; the check at the end hides it again if too few
        ' real sizes survive.
        glassSizeQuestion.Answers.SetVisible(True, "Unanswered")

        If Not attributeDataSet Is Nothing Then
            For Each dRow As DataRow In attributeDataSet.Rows
                If Not dRow Is Nothing Then
                    ' Attr1 is split on commas: part 0 is the family label and part 1, when
                    ' present, is the size.
                    Dim sAttributes() As String = dRow("Attr1").ToString.Split(",")
                    Dim defaultGlassName As Boolean = False
                    Dim filterGlassType As String = sAttributes(0).Trim()

                    ' Maps the short family label stored in the table onto the wording used by the
                    ' family question's answers. For example, a "... Glass Quick Ship" label
                    ' becomes "... Quick Ship Glass". Labels not listed pass through unchanged and
                    ' must already match the answer text.
                    Select Case filterGlassType
                        Case "Novatech Glass"
                            filterGlassType = "Novatech Complete Line Glass"
                        Case "Novatech Glass Quick Ship"
                            filterGlassType = "Novatech Quick Ship Glass"
                        Case "Specialty Glass"
                            filterGlassType = "Specialty Complete Line Glass"
                        Case "Specialty Glass Quick Ship"
                            filterGlassType = "Specialty Quick Ship Glass"
                        Case "Standard"
                            filterGlassType = "Standard Complete Line"
                        Case "Trimlite Glass"
                            filterGlassType = "Trimlite Complete Line Glass"
                        Case "Trimlite Glass Quick Ship"
                            filterGlassType = "Trimlite Quick Ship Glass"
                        Case "Verre Select"
                            filterGlassType = "Verre Complete Line Select"
                        Case "Verre Select Quick Ship"
                            filterGlassType = "Verre Quick Ship Select"
                        Case "Vitre-Art Glass"
                            filterGlassType = "Vitre-Art Complete Line Glass"
                    End Select
                    If glassFamilyQuestion.CurrentAnswerBackendName.ToUpper = filterGlassType.ToUpper Then ''-------------- The match of first part of attributes at glass size level.
                        ' Rows with no size part after the comma cannot select a size and are
                        ' skipped.
                        If UBound(sAttributes) > 0 Then
                            sAttributes(1) = sAttributes(1).Trim().ToUpper

                            Dim rowCount As Integer
                            For rowCount = 0 To glassSizeAnswers.Count - 1
                                ' The size match is case-insensitive on backend names, and
                                ' SetVisible is given the trimmed, uppercased size text from the
                                ' row.
                                If glassSizeAnswers(rowCount).BackendName.ToUpper = sAttributes(1) Then
                                    glassSizeQuestion.Answers.SetVisible(True, sAttributes(1))
                                End If
                            Next
                        End If
                    End If
                End If
            Next

        End If

        ' Visible answers include "Unanswered". With "Unanswered" plus two sizes (count 3) it
        ' stays selectable. With one size (count 2) it is hidden so only that size shows, and with
        ' no match (count 1) nothing remains visible.
        If glassSizeQuestion.GetVisibleAnswers().Count < 3 Then
            glassSizeQuestion.Answers.SetVisible(False, "Unanswered")
        End If

    End Sub

#End Region

#Region "SLAB STYLE FILTER BY DOOR"

    ''' <summary>
    ''' Restricts the steel slab-style answers to the styles the Attributes table (group 25) lists
    ''' for the present slab product lines and the current door size. The product-line list comes
    ''' from whichever steel, smooth and wood-grain slab questions exist in the panel group. For a
    ''' unit product, the three questions are hidden instead and no query runs.
    ''' </summary>
    Public Sub SlabStyleFilterByDoor(ByRef window As Window, ByVal isDoor As Boolean)
        Dim doorSlabStyleQuestionSteel As Question = Nothing
        Dim doorSlabStyleQuestionSmooth As Question = Nothing
        Dim doorSlabStyleQuestionWoodGrain As Question = Nothing


        Dim firstRun As Boolean = True
        Dim slabProductLine As String = ""
        Dim glassSizeBackendName As String
        Dim unitAttributetype As String = "C"
        Dim groupId As Integer = 25

        Dim sQuery As New System.Text.StringBuilder

        Dim attributeDataSet As DataTable = Nothing

        ' A unit product takes the door-panel questions even when the routine is called for a
        ' sidelite.
        If isDoor = True Or window.ProductType = ProductTypes.Unit Then
            If Not window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELSTEELSLAB) Is Nothing Then
                doorSlabStyleQuestionSteel = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELSTEELSLAB)
                slabProductLine = "Steel Door Slab"
                ' Example: with steel and smooth questions present, the text becomes Steel Door
                ' Slab' OR Attr1 ='Fiberglass Smooth Slab, which the clause reads as (Attr1 =
                ' 'Steel Door Slab' OR Attr1 ='Fiberglass Smooth Slab').
                firstRun = False
            End If
            If Not window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Smooth Slab Style") Is Nothing Then
                doorSlabStyleQuestionSmooth = window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Smooth Slab Style")
                If Not firstRun Then
                    slabProductLine = slabProductLine & "' OR Attr1 ='"
                End If
                firstRun = False
                slabProductLine = slabProductLine + "Fiberglass Smooth Slab"
            End If
            If Not window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Wood Grain Slab Style") Is Nothing Then
                doorSlabStyleQuestionWoodGrain = window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Wood Grain Slab Style")

                If Not firstRun Then
                    slabProductLine = slabProductLine & "' OR Attr1 ='"
                End If

                ' The wood-grain line is added last, so it needs no firstRun update afterwards.
                slabProductLine = slabProductLine + "Fiberglass Wood  Slab"
            End If
        Else ' sidelite
            Dim isDoorSize As Boolean = False
            ' A sidelite with Width of 24 or more is looked up with the door slab product lines; a
            ' narrower one uses the sidelite lines. For example, width 30 queries "Steel Door
            ' Slab" while width 12 queries "Steel Sidelite Slab".
            If window.Width >= 24 Then
                isDoorSize = True
            End If
            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITESTEELSLAB) Is Nothing Then
                doorSlabStyleQuestionSteel = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITESTEELSLAB)
                If isDoorSize Then
                    slabProductLine = "Steel Door Slab"
                Else
                    slabProductLine = "Steel Sidelite Slab"
                End If
                firstRun = False
            End If

            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Smooth Sidelite Style") Is Nothing Then
                doorSlabStyleQuestionSmooth = window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Smooth Sidelite Style")
                If Not firstRun Then
                    slabProductLine = slabProductLine & "' OR Attr1 ='"
                End If
                firstRun = False
                If isDoorSize Then
                    slabProductLine = slabProductLine + "Fiberglass Smooth Slab"
                Else
                    slabProductLine = slabProductLine + "Fiberglass Smooth Sidelite"
                End If
            End If

            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Wood Grain Sidelite") Is Nothing Then
                doorSlabStyleQuestionWoodGrain = window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Wood Grain Sidelite")

                If Not firstRun Then
                    slabProductLine = slabProductLine & "' OR Attr1 ='"
                End If

                If isDoorSize Then
                    slabProductLine = slabProductLine + "Fiberglass Wood  Slab"
                Else
                    slabProductLine = slabProductLine + "Fiberglass Wood  Sidelite"
                End If
            End If
        End If

        'Glasss Size dependency is not required for unit product.
        If window.ProductType = ProductTypes.Unit Then
            ' HideQuestion also makes "Unanswered" the current answer where that answer exists, so
            ' a slab style chosen earlier does not carry over for a unit product.
            HideQuestion(doorSlabStyleQuestionSteel)
            HideQuestion(doorSlabStyleQuestionSmooth)
            HideQuestion(doorSlabStyleQuestionWoodGrain)
            Exit Sub
        End If

        If (Not window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) Is Nothing) Then
            If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName = "Complete Unit" Then
                ' Nothing to do here
            Else
                unitAttributetype = unitAttributetype & "' OR Attr3 = 'R"
            End If
        End If

        ' The size text from GetDoorSize is matched against Attr2 with apostrophes doubled;
        ' slabProductLine holds only the fixed text assembled above.
        glassSizeBackendName = GetDoorSize(window, False)
        sQuery.Append("SELECT Attr1, AttrValue FROM Attributes")
        sQuery.Append(" WHERE ")
        sQuery.Append("(Attr1 = '" & slabProductLine & "')")
        sQuery.Append(" AND ")
        sQuery.Append("Attr2 = '" & If(glassSizeBackendName, "").Replace("'", "''") & "'")
        sQuery.Append(" AND ")
        sQuery.Append("(Attr3 = '" & unitAttributetype & "')")
        sQuery.Append(" AND ")
        sQuery.Append("GroupID = " & groupId)

        Dim perfCounter As ParadigmPerformance = CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - SlabStyleFilterByDoor")
        FillAttributeDataset(sQuery.ToString(), attributeDataSet)
        If Not perfCounter Is Nothing Then
            perfCounter.Stop()
        End If

        ' Only the steel question is filtered against the rows. The smooth and wood-grain
        ' questions serve only to add their product lines to the query.
        If Not doorSlabStyleQuestionSteel Is Nothing Then

            ' The styles visible before this call are captured first, and only those can be
            ' re-shown, so the filter narrows rather than rebuilds.
            Dim glassNameAnswers As AnswerList = doorSlabStyleQuestionSteel.GetVisibleAnswers()
            doorSlabStyleQuestionSteel.HideAllAnswers()
            doorSlabStyleQuestionSteel.Answers.SetVisible(True, "Unanswered")

            If Not attributeDataSet Is Nothing Then

                For Each dRow As DataRow In attributeDataSet.Rows
                    If Not dRow Is Nothing Then

                        Dim slabStyle As String = dRow("AttrValue").ToString()

                        ' If the answer collection finds an item directly by the row's AttrValue,
                        ' the captured visible list is scanned for a case-insensitive match.
                        ' Otherwise every steel answer is compared case-insensitively, and on a
                        ' match the captured list is scanned the same way. Both paths re-show an
                        ' answer by its own backend name.
                        If doorSlabStyleQuestionSteel.Answers.Item(dRow("AttrValue")) Is Nothing = False Then
                            For rowCount As Integer = 0 To glassNameAnswers.Count - 1
                                Dim attr2 As String = glassNameAnswers(rowCount).BackendName
                                If glassNameAnswers(rowCount).BackendName.Trim.ToUpper = slabStyle.ToUpper Then
                                    doorSlabStyleQuestionSteel.Answers.SetVisible(True, glassNameAnswers(rowCount).BackendName)
                                End If
                            Next
                        Else
                            Dim slabStyleData As String = dRow("AttrValue").ToString.Trim.ToUpper
                            For Each asteelAnswer As Answer In doorSlabStyleQuestionSteel.Answers
                                If asteelAnswer.BackendName.Trim.ToUpper = slabStyleData Then
                                    For rowCount As Integer = 0 To glassNameAnswers.Count - 1
                                        Dim debugText As String = glassNameAnswers(rowCount).ToString()
                                        If glassNameAnswers(rowCount).BackendName.Trim.ToUpper = slabStyleData Then
                                            doorSlabStyleQuestionSteel.Answers.SetVisible(True, glassNameAnswers(rowCount).BackendName)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            ' Same rule as for glass sizes: fewer than two real styles left hides "Unanswered".
            If doorSlabStyleQuestionSteel.GetVisibleAnswers().Count < 3 Then
                doorSlabStyleQuestionSteel.Answers.SetVisible(False, "Unanswered")
            End If

        End If

    End Sub
    ''' <summary>
    ''' Hides a question completely: every answer is hidden, "Unanswered" is shown and made current
    ''' when present, and the question itself becomes invisible. A Nothing question is ignored.
    ''' </summary>
    Private Sub HideQuestion(ByRef oQ As Question)
        If Not oQ Is Nothing Then
            oQ.HideAllAnswers()
            Dim oA As Answer = oQ.Answers("Unanswered")
            If Not oA Is Nothing Then
                oA.Visible = True
                oQ.CurrentAnswer = oA
            End If
            oQ.Visible = False
        End If
    End Sub

#End Region

#Region "SLAB STYLE FILTER BY SIZE GLASS"

    ''' <summary>
    ''' Narrows slab styles by the chosen glass size using group 26. It acts only when the size
    ''' question exists, is visible, and has a current answer whose display name is not blank. A
    ''' "Custom" size limits the smooth and wood-grain questions to "Flush" without a query. Any
    ''' other size queries by size and unit type, and only the steel question is filtered by the
    ''' result.
    ''' </summary>
    Public Sub SlabStyleFilterByGlassSize(ByRef window As Window, ByVal isDoor As Boolean)

        Dim doorSlabStyleQuestionSteel As Question = Nothing
        Dim doorSlabStyleQuestionSmooth As Question = Nothing
        Dim doorSlabStyleQuestionWoodGrain As Question = Nothing
        Dim glassSizeQuestion As Question = Nothing
        Dim firstRun As Boolean = True
        Dim unitAttributetype As String = "C"
        Dim groupId As Integer = 26

        Dim sQuery As New System.Text.StringBuilder

        Dim attributeDataSet As DataTable = Nothing

        If isDoor = True Then
            If Not window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELSTEELSLAB) Is Nothing Then
                doorSlabStyleQuestionSteel = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELSTEELSLAB)
            End If
            If Not window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Smooth Slab Style") Is Nothing Then
                doorSlabStyleQuestionSmooth = window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Smooth Slab Style")
            End If
            If Not window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Wood Grain Slab Style") Is Nothing Then
                doorSlabStyleQuestionWoodGrain = window.QuestionGroups(qgDOORPANEL).Questions("Fiberglass Wood Grain Slab Style")
            End If
        Else
            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITESTEELSLAB) Is Nothing Then
                doorSlabStyleQuestionSteel = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITESTEELSLAB)
            End If
            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Smooth Sidelite Style") Is Nothing Then
                doorSlabStyleQuestionSmooth = window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Smooth Sidelite Style")
            End If
            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Wood Grain Sidelite") Is Nothing Then
                doorSlabStyleQuestionWoodGrain = window.QuestionGroups(qgSIDELITEPANEL).Questions("Fiberglass Wood Grain Sidelite")
            End If
        End If

        If isDoor Then
            glassSizeQuestion = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE)
        Else
            glassSizeQuestion = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE)
        End If

        If glassSizeQuestion Is Nothing Then
            Exit Sub
        End If

        ' A missing or blank size answer leaves every slab question untouched.
        If (Not glassSizeQuestion.CurrentAnswer Is Nothing AndAlso glassSizeQuestion.CurrentAnswer.DisplayName.Trim.Length > 0) Then

            Dim glassSizeBackendName As String = glassSizeQuestion.CurrentAnswerBackendName
            If glassSizeQuestion.Visible = True Then
                If (Not window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) Is Nothing) Then
                    If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName = "Complete Unit" Then
                        ' Nothing to do here
                    Else
                        unitAttributetype = unitAttributetype & "' OR Attr3 = 'R"
                    End If
                End If


                ' On the "Custom" path the steel question is left as it is. "Unanswered" is not
                ' re-shown on the smooth and wood-grain questions, so "Flush" is their only
                ' visible answer when they have one.
                If (glassSizeBackendName = "Custom") Then
                    If Not doorSlabStyleQuestionSmooth Is Nothing Then
                        doorSlabStyleQuestionSmooth.HideAllAnswers()
                        doorSlabStyleQuestionSmooth.Answers.SetVisible(True, "Flush")
                    End If
                    If Not doorSlabStyleQuestionWoodGrain Is Nothing Then
                        doorSlabStyleQuestionWoodGrain.HideAllAnswers()
                        doorSlabStyleQuestionWoodGrain.Answers.SetVisible(True, "Flush")
                    End If
                Else
                    ' The query has no product-line condition, so rows for every slab line come
                    ' back; the loop below keeps only rows whose Attr1 contains "Steel".
                    sQuery.Append("SELECT Attr1, AttrValue FROM Attributes")
                    sQuery.Append(" WHERE ")
                    sQuery.Append("Attr2 = '" & If(glassSizeBackendName, "").Replace("'", "''") & "'")
                    sQuery.Append(" AND ")
                    sQuery.Append("(Attr3 = '" & unitAttributetype & "')")
                    sQuery.Append(" AND ")
                    sQuery.Append("GroupID = " & groupId)

                    Dim perfCounter As ParadigmPerformance = CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - SlabStyleFilterByGlassSize")
                    FillAttributeDataset(sQuery.ToString(), attributeDataSet)
                    If Not perfCounter Is Nothing Then
                        perfCounter.Stop()
                    End If
                    If Not doorSlabStyleQuestionSteel Is Nothing Then

                        ' Captured before hiding, so only steel styles visible before this call
                        ' can come back.
                        Dim glassNameAnswers As AnswerList = doorSlabStyleQuestionSteel.GetVisibleAnswers()
                        doorSlabStyleQuestionSteel.HideAllAnswers()
                        doorSlabStyleQuestionSteel.Answers.SetVisible(True, "Unanswered")

                        If Not attributeDataSet Is Nothing Then

                            For Each dRow As DataRow In attributeDataSet.Rows
                                If Not dRow Is Nothing AndAlso (dRow("Attr1").ToString.Contains("Steel")) Then
                                    Dim slabStyle As String = dRow("AttrValue").ToString.Trim().ToUpper
                                    For rowCount As Integer = 0 To glassNameAnswers.Count - 1
                                        Dim temp As String = glassNameAnswers(rowCount).BackendName.Trim.ToUpper
                                        If glassNameAnswers(rowCount).BackendName.Trim.ToUpper = slabStyle Then
                                            doorSlabStyleQuestionSteel.Answers.SetVisible(True, glassNameAnswers(rowCount).BackendName)
                                            ' Each row re-shows at most one style; the scan stops
                                            ' at the first visible answer that matches.
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End If

                        ' Fewer than two real steel styles left hides "Unanswered", as in the
                        ' other filters.
                        If doorSlabStyleQuestionSteel.GetVisibleAnswers().Count < 3 Then
                            doorSlabStyleQuestionSteel.Answers.SetVisible(False, "Unanswered")
                        End If
                    End If

                End If
            End If

        End If

    End Sub

#End Region

#Region "GLASS NAME FILTER"

    ''' <summary>
    ''' Rebuilds the visible glass name answers from all group 27 rows for the current unit type. A
    ''' row's name is shown only if its family fits the name question and its size answer is
    ''' currently visible in the size question. Unlike the size filter, it does not capture the
    ''' earlier visible names, so a name hidden before can reappear.
    ''' </summary>
    Public Sub GlassNameFilter(ByRef window As Window, ByVal isDoor As Boolean)

        Dim glassSizeQuestion As Question = Nothing
        Dim glassNameQuestion As Question = Nothing

        Dim groupId As Integer = 27
        ' Set when the family answer contains "Quick Ship"; the row loop then skips any row whose
        ' family part lacks "Quick Ship".
        Dim isQuickShipProduct As Boolean = False

        Dim unitAttributetype As String = "C"

        Dim sQuery As New System.Text.StringBuilder

        Dim attributeDataSet As DataTable = Nothing

        Dim filterGlassSize As Answer = Nothing

        If isDoor = True Then
            glassSizeQuestion = window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSSIZE)
            If Not (window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY)) Is Nothing Then
                If window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName.Contains("Quick Ship") = True Then
                    isQuickShipProduct = True
                End If
            End If
            For Each panelQuestion As Question In window.QuestionGroups(qgDOORPANEL).Questions
                If panelQuestion.Visible = True Then
                    If panelQuestion.BackendName.Contains("Glass Name") Then
                        glassNameQuestion = panelQuestion
                        Exit For
                    ElseIf panelQuestion.BackendName.Contains("Select Name") Then
                        glassNameQuestion = panelQuestion
                        Exit For
                    End If
                End If
            Next
        Else ' isSidelite
            ' When IsSideliteWithCustomGlass returns True, no questions are picked and
            ' glassSizeQuestion stays Nothing, so the check below exits without touching the
            ' names.
            If Not IsSideliteWithCustomGlass(window) Then
                glassSizeQuestion = window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSSIZE)
                If Not (window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY)) Is Nothing Then
                    If window.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName.Contains("Quick Ship") = True Then
                        isQuickShipProduct = True
                    End If
                End If
                For Each panelQuestion As Question In window.QuestionGroups(qgSIDELITEPANEL).Questions
                    If panelQuestion.Visible = True Then
                        If panelQuestion.BackendName.Contains("Glass Name") Then
                            glassNameQuestion = panelQuestion
                            Exit For
                        ElseIf panelQuestion.BackendName.Contains("Select Name") Then
                            glassNameQuestion = panelQuestion
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        ' Both the name question and the size question are required; without either, the routine
        ' returns before running a query.
        If glassNameQuestion Is Nothing Or glassSizeQuestion Is Nothing Then
            Exit Sub
        End If

        If (Not window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) Is Nothing) Then
            If window.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName = "Complete Unit" Then
                ' Nothing to do here
            Else
                unitAttributetype = unitAttributetype & "' OR Attr3 = 'R"
            End If
        End If

        ' The query has no name or size condition; DISTINCT drops repeated family and name pairs,
        ' and the size and family tests happen per row below.
        sQuery.Append("SELECT DISTINCT Attr1, AttrValue FROM Attributes")
        sQuery.Append(" WHERE ")
        sQuery.Append("(Attr3 = '" & unitAttributetype & "')")
        sQuery.Append(" AND ")
        sQuery.Append("GroupID = " & groupId)

        Dim perfCounter As ParadigmPerformance = CreateStartPerformanceCounter(window, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - GlassNameFilter")
        FillAttributeDataset(sQuery.ToString(), attributeDataSet)
        If Not perfCounter Is Nothing Then
            perfCounter.Stop()
        End If

        glassNameQuestion.HideAllAnswers()

        glassNameQuestion.Answers.SetVisible(True, "Unanswered")

        If Not attributeDataSet Is Nothing Then
            Dim sAttributes() As String
            Dim filterGlassType As String

            For Each dRow As DataRow In attributeDataSet.Rows
                If Not dRow Is Nothing Then
                    sAttributes = dRow("Attr1").ToString.Split(",")
                    ' Family parts without "Quick Ship" are rejected only for a quick-ship family;
                    ' for other families, rows of both kinds pass this test.
                    If isQuickShipProduct = True Then
                        If Not sAttributes(0).Contains("Quick Ship") Then
                            Continue For
                        End If
                    End If
                    ' The first word of the family part must occur in the name question's backend
                    ' name. For example, Attr1 "Alpha Glass, S1" gives "Alpha", which only a name
                    ' question whose backend name contains "Alpha" accepts.
                    If glassNameQuestion.BackendName.Contains(sAttributes(0).Split(" ")(0)) Then
                        If UBound(sAttributes) > 0 Then
                            filterGlassType = sAttributes(1).Trim()
                            ' The trimmed size part is used as the key into the size answers. When
                            ' the lookup gives Nothing, or the size is hidden, the row's name
                            ' stays hidden.
                            filterGlassSize = glassSizeQuestion.Answers(filterGlassType)
                            If Not filterGlassSize Is Nothing Then
                                If filterGlassSize.Visible = True Then
                                    ' AttrValue carries the backend name of the glass name answer
                                    ' to show.
                                    glassNameQuestion.Answers.SetVisible(True, CStr(dRow("AttrValue")))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' With fewer than two real names visible, "Unanswered" is hidden so a single name stands
        ' alone.
        If glassNameQuestion.GetVisibleAnswers().Count < 3 Then
            glassNameQuestion.Answers.SetVisible(False, "Unanswered")
        End If

    End Sub

#End Region

End Class
