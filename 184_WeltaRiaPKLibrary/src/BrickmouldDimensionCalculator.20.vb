' Narrows the glass size, caming and energy answers offered for a door or sidelite panel by
' querying the Attributes table, and checks whether slab dimensions fall inside a custom slab's
' size range. The three filter methods share one row layout of the filter table, whose group id
' comes from PanelToSizeFilterGetFilterTable: attr1 holds the glass manufacturer, attr2 the glass
' name, attr3 the size, attrvalue the caming and flddesc the energy option. Each step reads the
' answers chosen before it: caming needs the chosen size, and energy needs both size and caming.
' Each method hides every answer, shows "Unanswered", then re-shows the answers the query
' returned.
Imports System.Data.OleDb

Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Imports WindowClassLibrary.ClassLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region "Members and Constants"

    ' question groups

#End Region

    ''' <summary>
    ''' Limits the panel's glass size answers to sizes the filter table lists for the chosen glass
    ''' manufacturer and name that also suit the door size, and for fiberglass slabs the chosen
    ''' texture and slab manufacturer. IsSidelite picks between the sidelite and door panel question
    ''' groups.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassSize(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        Dim sizeFilterSql, slabTexture As String
        Dim isFiberglass As Boolean
        Dim glassNameQuestion, glassSizeQuestion As Question
        Dim questionGroup As String
        Dim glassNameQuestionName As String = ""
        questionGroup = ""
        Dim slabManufacturerQuestion As String = ""

        ' The sidelite and door panel groups use different question names for the same data, so
        ' the group and the slab manufacturer question are chosen together here.
        If IsSidelite Then
            questionGroup = qgSIDELITEPANEL
            slabManufacturerQuestion = qSIDELITEFIBERGLASSSLABMANUFACTURER
        Else
            questionGroup = qgDOORPANEL
            slabManufacturerQuestion = qDOORPANELFIBERGLASSSLABMANUFACTURER
        End If

        isFiberglass = IsFiberglassSlab(sourceWindow)
        glassNameQuestion = Nothing
        glassSizeQuestion = Nothing
        ' This subquery lists the sizes that group 24 allows for the door size; the texture filter
        ' below may narrow it further before it is used as the IN list of the main query.
        sizeFilterSql = "Select distinct attrvalue from attributes where groupid = 24 and attr1 = '" & Replace(GetDoorSize(sourceWindow, True), "'", "''") & "'"
        slabTexture = ""
        glassNameQuestionName = PanelToSizeFilterGetGlassNameQuestion(sourceWindow, IsSidelite)

        ' The glass name question is used only while it is visible, so a hidden name question
        ' sends the method to the reset branch at the end, leaving only "Unanswered".
        If sourceWindow.QuestionGroups(questionGroup) IsNot Nothing Then
            If sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName) IsNot Nothing AndAlso sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName).Visible Then
                glassNameQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName)
            End If
            If IsSidelite Then
                If sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                    glassSizeQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSSIZE)
                End If
            Else
                If sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                    glassSizeQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSSIZE)
                End If
            End If
        End If

        Dim slabManufacturer As String = ""
        ' The slab manufacturer is read only for fiberglass slabs; it stays empty otherwise, and
        ' only the fiberglass texture filter uses it.
        If isFiberglass Then
            slabManufacturer = CSSharedFunctions.GetAnswerBackendName(sourceWindow, questionGroup, slabManufacturerQuestion)
        End If

        Dim sql As String
        Dim answerIndex As Integer
        Dim glassManufacturer As String
        Dim sizeAnswers As AnswerList
        Dim glassTable As DataTable
        Dim textureQuestion As Question
        Dim textureFilter, doorSize, doorWidth, doorHeight As String

        ' Filtering needs both questions and an answered glass name; when the size question exists
        ' without them, the ElseIf branch below clears it to "Unanswered".
        If glassSizeQuestion IsNot Nothing AndAlso glassNameQuestion IsNot Nothing AndAlso glassNameQuestion.CurrentAnswer IsNot Nothing Then
            If IsFiberglassSlab(sourceWindow) Then
                textureQuestion = Nothing
                ' The unit-level fiberglass texture is the default source of the texture.
                If sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE) IsNot Nothing Then
                    textureQuestion = sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE)
                End If
                ' With internal options enabled, a visible and answered panel-level texture
                ' question replaces the unit-level one.
                If IsInternalOptionsEnabled(sourceWindow) Then
                    If IsSidelite Then
                        If sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                            If sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE).Visible AndAlso sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE).CurrentAnswer IsNot Nothing Then
                                textureQuestion = sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE)
                            End If
                        End If
                    Else
                        If sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE) IsNot Nothing AndAlso sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE).Visible AndAlso sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE).CurrentAnswer IsNot Nothing Then
                            textureQuestion = sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE)
                        End If
                    End If
                End If
                ' The texture is stored in upper case for the round-top check further down. The
                ' filter keeps only group 24 rows whose attr1 and attrvalue are linked, through
                ' groups 25 and 26, to group 446 entries for this door size, texture and slab
                ' manufacturer.
                If textureQuestion IsNot Nothing AndAlso textureQuestion.CurrentAnswer IsNot Nothing Then
                    slabTexture = textureQuestion.CurrentAnswerBackendName.ToUpper()
                    textureFilter = " and attr1 in  (select distinct attr2 from attributes where groupid = 25 and attr2 = '" & Replace(GetDoorSize(sourceWindow, False), "'", "''") & _
                        "' and attrvalue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & Replace(GetDoorSize(sourceWindow, False), "'", "''") & _
                        "' and attr3 = '" & Replace(textureQuestion.CurrentAnswerBackendName, "'", "''") & _
                        "' and flddesc = '" & Replace(slabManufacturer, "'", "''") & _
                        "')) and AttrValue in (select distinct Attr2 from Attributes where GroupID = 26 and AttrValue in (select distinct attr1 from attributes where groupid = 446 and attr2 = '" & Replace(GetDoorSize(sourceWindow, False), "'", "''") & _
                        "' and attr3 = '" & Replace(textureQuestion.CurrentAnswerBackendName, "'", "''") & _
                        "' and flddesc = '" & Replace(slabManufacturer, "'", "''") & "'))"
                    sizeFilterSql &= textureFilter
                End If
            End If

            glassTable = Nothing
            ' The main query returns the sizes (attr3) listed for this glass manufacturer and
            ' glass name that also appear in the size filter subquery.
            glassManufacturer = PanelToSizeFilterGetGlassManuf(sourceWindow, IsSidelite)
            sql = "SELECT DISTINCT attr3 from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & _
                " and attr1 = '" & glassManufacturer.Replace("'", "''") & _
                "' and attr2 = '" & glassNameQuestion.CurrentAnswerBackendName.Replace("'", "''") & _
                "' and attr3 in (" & sizeFilterSql & ")"

            ' Series 20 replaces the main query with a LIKE match on the door size's width and
            ' height. It drops the group 24 subquery, and with it any texture filter.
            If sourceWindow.SeriesID = 20 Then
                doorSize = GetDoorSize(sourceWindow, False)
                ' This assumes the size text contains "X" with one separator character before it.
                ' For "36 X 80", IndexOf("X") is 3, so the width is "36" and the height is "X 80".
                doorWidth = doorSize.Substring(0, doorSize.IndexOf("X") - 1)
                doorHeight = doorSize.Substring(doorSize.IndexOf("X"))
                ' A height not ending in " 8" gets a trailing wildcard. "X 80" becomes "X 80%", so
                ' the query matches attr3 LIKE '36%' AND LIKE '%X 80%'.
                If Not doorHeight.EndsWith(" 8") Then
                    doorHeight &= "%"
                End If
                sql = "SELECT DISTINCT attr3 from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & _
                    " and attr1 = '" & glassManufacturer.Replace("'", "''") & _
                    "' and attr2 = '" & glassNameQuestion.CurrentAnswerBackendName.Replace("'", "''") & _
                    "' and attr3 like '" & Replace(doorWidth, "'", "''") & _
                    "%' and attr3 like '%" & Replace(doorHeight, "'", "''") & "'"
            End If

            FillAttributeDataset(sql, glassTable)
            ' The currently visible answers are captured before hiding, so only sizes that were
            ' already visible can reappear. Any earlier filtering of this question is kept.
            sizeAnswers = glassSizeQuestion.GetVisibleAnswers()
            glassSizeQuestion.HideAllAnswers()
            glassSizeQuestion.Answers.SetVisible(True, "Unanswered")

            If glassTable IsNot Nothing Then
                For Each row As DataRow In glassTable.Rows
                    If row IsNot Nothing Then
                        For answerIndex = 0 To sizeAnswers.Count - 1
                            ' Backend names are compared with table values in upper case on both
                            ' sides, and SetVisible is then called with the table's value.
                            If sizeAnswers(answerIndex).BackendName.ToUpper() = row(0).ToString().ToUpper() Then
                                glassSizeQuestion.Answers.SetVisible(True, row(0).ToString())
                                ' A round-top size is hidden again when the slab has a real
                                ' texture, meaning neither empty, "UNANSWERED" nor "SMOOTH". This
                                ' does not apply when the panel's glass family is "BORE NO GLASS"
                                ' or the slab manufacturer is MASTERGRAIN.
                                If sizeAnswers(answerIndex).BackendName.ToUpper().Contains("ROUND TOP") AndAlso slabTexture <> "" AndAlso slabTexture <> "UNANSWERED" AndAlso slabTexture <> "SMOOTH" Then
                                    If (IsSidelite AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY) <> "BORE NO GLASS") OrElse _
                                       (Not IsSidelite AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY) <> "BORE NO GLASS") Then
                                        If slabManufacturer.ToUpper() <> "MASTERGRAIN" Then
                                            glassSizeQuestion.Answers.SetVisible(False, row(0).ToString())
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            ' For internal options, if filtering left only "Unanswered" visible, a broader query
            ' is run. It drops the door size and texture filter and keeps only the manufacturer
            ' and glass name.
            If IsInternalOptionsEnabled(sourceWindow) Then
                If glassSizeQuestion.VisibleAnswerCount() = 1 AndAlso glassSizeQuestion.Answers("Unanswered").Visible Then
                    sql = "SELECT DISTINCT attr3 from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & _
                        " and attr1 = '" & glassManufacturer.Replace("'", "''") & _
                        "' and attr2 = '" & glassNameQuestion.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    FillAttributeDataset(sql, glassTable)
                    ' The fallback matches against the full answer list instead of the earlier
                    ' visible subset, so sizes hidden before this method ran can be shown. The
                    ' round-top rule still applies.
                    sizeAnswers = glassSizeQuestion.Answers
                    answerIndex = 0
                    glassSizeQuestion.HideAllAnswers()
                    glassSizeQuestion.Answers.SetVisible(True, "Unanswered")

                    If glassTable IsNot Nothing Then
                        For Each internalRow As DataRow In glassTable.Rows
                            If internalRow IsNot Nothing Then
                                For answerIndex = 0 To sizeAnswers.Count - 1
                                    If sizeAnswers(answerIndex).BackendName.ToUpper() = internalRow(0).ToString().ToUpper() Then
                                        glassSizeQuestion.Answers.SetVisible(True, internalRow(0).ToString())
                                        If sizeAnswers(answerIndex).BackendName.ToUpper().Contains("ROUND TOP") AndAlso slabTexture <> "" AndAlso slabTexture <> "UNANSWERED" AndAlso slabTexture <> "SMOOTH" Then
                                            If (IsSidelite AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY) <> "BORE NO GLASS") OrElse _
                                               (Not IsSidelite AndAlso CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY) <> "BORE NO GLASS") Then
                                                If slabManufacturer.ToUpper() <> "MASTERGRAIN" Then
                                                    glassSizeQuestion.Answers.SetVisible(False, internalRow(0).ToString())
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        ElseIf glassSizeQuestion IsNot Nothing Then
            ' Without an answered, visible glass name, no size can be chosen, so only "Unanswered"
            ' is left.
            glassSizeQuestion.HideAllAnswers()
            glassSizeQuestion.Answers.SetVisible(True, "Unanswered")
        End If
    End Sub

    ''' <summary>
    ''' Shows the caming answers (attrvalue) listed for the chosen glass manufacturer, glass name
    ''' and glass size of the door or sidelite panel.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassCaming(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        Dim glassNameQuestion, camingQuestion, glassSizeQuestion As Question
        Dim questionGroup As String
        Dim glassNameQuestionName As String = ""
        questionGroup = ""

        If IsSidelite Then
            questionGroup = qgSIDELITEPANEL
        Else
            questionGroup = qgDOORPANEL
        End If

        glassNameQuestion = Nothing
        glassSizeQuestion = Nothing
        camingQuestion = Nothing
        glassNameQuestionName = PanelToSizeFilterGetGlassNameQuestion(sourceWindow, IsSidelite)

        ' The glass name question counts only when visible, like in the size filter; the size and
        ' caming questions are taken regardless of visibility.
        If sourceWindow.QuestionGroups(questionGroup) IsNot Nothing Then
            If sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName) IsNot Nothing AndAlso sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName).Visible Then
                glassNameQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName)
            End If
            If IsSidelite Then
                If sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                    glassSizeQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSSIZE)
                End If
                If sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSCAMING) IsNot Nothing Then
                    camingQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSCAMING)
                End If
            Else
                If sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                    glassSizeQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSSIZE)
                End If
                If sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSCAMING) IsNot Nothing Then
                    camingQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSCAMING)
                End If
            End If
        End If

        Dim sql, glassManufacturer As String
        Dim camingTable As DataTable

        ' When all three questions exist but the name or size is unanswered, the caming answers
        ' are left as they are. Only a missing question leads to the reset branch.
        If glassSizeQuestion IsNot Nothing And glassNameQuestion IsNot Nothing And camingQuestion IsNot Nothing Then
            If glassNameQuestion.CurrentAnswer IsNot Nothing And glassSizeQuestion.CurrentAnswer IsNot Nothing Then
                camingTable = Nothing
                glassManufacturer = PanelToSizeFilterGetGlassManuf(sourceWindow, IsSidelite)
                ' The size answer is now part of the match, so this must run after the size has
                ' been chosen.
                sql = "SELECT DISTINCT attrvalue from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & _
                    " and attr1 = '" & glassManufacturer.Replace("'", "''") & _
                    "' and attr2 = '" & glassNameQuestion.CurrentAnswerBackendName.Replace("'", "''") & _
                    "' and attr3 = '" & glassSizeQuestion.CurrentAnswerBackendName.Replace("'", "''") & "'"
                FillAttributeDataset(sql, camingTable)
                camingQuestion.HideAllAnswers()
                camingQuestion.Answers.SetVisible(True, "Unanswered")

                If camingTable IsNot Nothing Then
                    For Each row As DataRow In camingTable.Rows
                        If row IsNot Nothing Then
                            ' Every caming value the table returns is shown, with no cross-check
                            ' against the answers that were visible before.
                            camingQuestion.Answers.SetVisible(True, row(0).ToString())
                        End If
                    Next
                End If
            End If
        ElseIf camingQuestion IsNot Nothing Then
            ' With a question missing, caming cannot be derived, so it is reduced to "Unanswered".
            camingQuestion.HideAllAnswers()
            camingQuestion.Answers.SetVisible(True, "Unanswered")
        End If
    End Sub

    ''' <summary>
    ''' Shows the energy glass options (flddesc) for the chosen glass manufacturer, name, size and
    ''' caming. The method does nothing when the product type is Window.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassEnergy(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)
        Dim glassNameQuestion, camingQuestion, energyQuestion, glassSizeQuestion As Question
        Dim questionGroup, glassNameQuestionName, sql, glassManufacturer As String
        Dim energyTable As DataTable

        If sourceWindow.ProductType <> ProductTypes.Window Then
            glassNameQuestionName = ""
            questionGroup = ""

            If IsSidelite Then
                questionGroup = qgSIDELITEPANEL
            Else
                questionGroup = qgDOORPANEL
            End If

            glassNameQuestion = Nothing
            glassSizeQuestion = Nothing
            camingQuestion = Nothing
            energyQuestion = Nothing
            glassNameQuestionName = PanelToSizeFilterGetGlassNameQuestion(sourceWindow, IsSidelite)

            If sourceWindow.QuestionGroups(questionGroup) IsNot Nothing Then
                If sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName) IsNot Nothing AndAlso sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName).Visible Then
                    glassNameQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(glassNameQuestionName)
                End If
                If IsSidelite Then
                    If sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                        glassSizeQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSSIZE)
                    End If
                    If sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSCAMING) IsNot Nothing Then
                        camingQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qSIDELITEGLASSCAMING)
                    End If
                    ' The energy questions are looked up by literal names: "Sidelite Energetic
                    ' Glass" for sidelites and "Energetic Glass" for door panels.
                    If sourceWindow.QuestionGroups(questionGroup).Questions("Sidelite Energetic Glass") IsNot Nothing Then
                        energyQuestion = sourceWindow.QuestionGroups(questionGroup).Questions("Sidelite Energetic Glass")
                    End If
                Else
                    If sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                        glassSizeQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSSIZE)
                    End If
                    If sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSCAMING) IsNot Nothing Then
                        camingQuestion = sourceWindow.QuestionGroups(questionGroup).Questions(qDOORPANELGLASSCAMING)
                    End If
                    If sourceWindow.QuestionGroups(questionGroup).Questions("Energetic Glass") IsNot Nothing Then
                        energyQuestion = sourceWindow.QuestionGroups(questionGroup).Questions("Energetic Glass")
                    End If
                End If
            End If

            If glassSizeQuestion IsNot Nothing And glassNameQuestion IsNot Nothing And camingQuestion IsNot Nothing And energyQuestion IsNot Nothing Then
                ' Name, size and caming must all be answered. Otherwise the energy answers are
                ' left unchanged, as in the caming filter.
                If glassNameQuestion.CurrentAnswer IsNot Nothing And glassSizeQuestion.CurrentAnswer IsNot Nothing And camingQuestion.CurrentAnswer IsNot Nothing Then
                    energyTable = Nothing
                    glassManufacturer = PanelToSizeFilterGetGlassManuf(sourceWindow, IsSidelite)
                    ' The caming answer is matched against attrvalue, the column the caming filter
                    ' reads its answers from.
                    sql = "SELECT DISTINCT flddesc from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(sourceWindow) & _
                        " and attr1 = '" & glassManufacturer.Replace("'", "''") & _
                        "' and attr2 = '" & glassNameQuestion.CurrentAnswerBackendName.Replace("'", "''") & _
                        "' and attr3 = '" & glassSizeQuestion.CurrentAnswerBackendName.Replace("'", "''") & _
                        "' and attrvalue = '" & camingQuestion.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    FillAttributeDataset(sql, energyTable)
                    energyQuestion.HideAllAnswers()
                    energyQuestion.Answers.SetVisible(True, "Unanswered")

                    If energyTable IsNot Nothing Then
                        For Each row As DataRow In energyTable.Rows
                            If row IsNot Nothing Then
                                energyQuestion.Answers.SetVisible(True, row(0).ToString())
                                ' The energy question is made visible once at least one option is
                                ' returned. With no rows, only "Unanswered" is shown and its
                                ' visibility is unchanged.
                                If Not energyQuestion.Visible Then
                                    energyQuestion.Visible = True
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf energyQuestion IsNot Nothing Then
                ' A missing question resets the energy answers to "Unanswered" without changing
                ' the question's visibility.
                energyQuestion.HideAllAnswers()
                energyQuestion.Answers.SetVisible(True, "Unanswered")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses a "|" separated string into minimum and maximum width and height.
    ''' </summary>
    Private Function FromStringToDecompressedSlabInfo(ByVal stringToParse As String) As DecompressedCustomSlabInfo
        Dim parts() As String
        Dim slabInfo As DecompressedCustomSlabInfo

        ' The bounds are set just after Nothing, so any string that fails to parse yields zero for
        ' all four.
        slabInfo = Nothing
        slabInfo.minWidth = 0
        slabInfo.maxWidth = 0
        slabInfo.minHeight = 0
        slabInfo.maxHeight = 0

        parts = stringToParse.Split("|"c)
        ' Exactly five parts are required, such as "30|36|79|96|", where the fifth part after the
        ' trailing bar is not read. Any other count leaves all bounds at zero.
        If parts.Length = 5 Then
            ' Val reads the leading number of each part and gives 0 for text that does not start
            ' with one. "30|36|79.5|96|" gives 30, 36, 79.5 and 96.
            slabInfo.minWidth = CSng(Val(Replace(parts(0), "|", "")))
            slabInfo.maxWidth = CSng(Val(Replace(parts(1), "|", "")))
            slabInfo.minHeight = CSng(Val(Replace(parts(2), "|", "")))
            slabInfo.maxHeight = CSng(Val(Replace(parts(3), "|", "")))
        End If

        Return slabInfo
    End Function

    ''' <summary>
    ''' Reports whether a slab of the given width and height lies within the custom slab's ranges.
    ''' Width bounds are inclusive on both ends.
    ''' </summary>
    Private Function DoesSlabFit(ByVal SlabWidth As Single, ByVal Slabheight As Single, ByVal CustomSlabInfo As DecompressedCustomSlabInfo) As Boolean
        Dim fits As Boolean = True

        ' Info equal to the default value, as after a failed parse with every bound zero, counts
        ' as not fitting.
        If Not CustomSlabInfo.Equals(Nothing) Then
            If SlabWidth >= CustomSlabInfo.minWidth And SlabWidth <= CustomSlabInfo.maxWidth Then
                Dim minHeight As Single
                ' A minimum height of exactly 79 or 84 is raised by 0.01, so it becomes exclusive.
                ' With a minimum of 79, a slab height of 79 fails and 79.5 fits; other minimums
                ' stay inclusive.
                Select Case CustomSlabInfo.minHeight
                    Case 79, 84
                        minHeight = CSng(CustomSlabInfo.minHeight + 0.01)
                    Case Else
                        minHeight = CustomSlabInfo.minHeight
                End Select

                ' The maximum height stays inclusive: a height equal to maxHeight fits.
                If Slabheight >= minHeight Then
                    If Slabheight <= CustomSlabInfo.maxHeight Then
                        fits = True
                    Else
                        fits = False
                    End If
                Else
                    fits = False
                End If
            Else
                fits = False
            End If
        Else
            fits = False
        End If

        Return fits
    End Function

End Class
