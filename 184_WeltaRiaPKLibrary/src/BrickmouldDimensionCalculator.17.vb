' Narrows the visible answers of door-panel and sidelite glass questions to the values listed in
' the attributes table, which FillAttributeDataset reads using SQL built from the window's current
' answers. Each filter snapshots the question's visible answers, hides them all and shows
' "Unanswered", then re-shows snapshot answers whose backend name matches a returned row, ignoring
' case. The v1 filters act only for economy doors or the ON and QC commodity stock programs
' (groups 545 and 546), while the v2 filters query group 558. Each query reads the current answers
' of the questions before it in the family, method, type and size chain.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    '************************************************************************************
    ' Filter Glass Size
    '************************************************************************************

#Region "Filtrar tamaño de vidrio"

    ''' <summary>
    ''' Filters the glass size question of the door panel or the sidelite by door size and, for
    ''' fiberglass slabs, by texture. It then applies a round-top rule, a Custom fallback for series
    ''' 20 and an unfiltered retry when internal options are on.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassSizeStandard(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        ' Base query listing every distinct glass size value in attribute group 24; the other
        ' clauses are appended to it.
        Const OWNTABLENAMEFILTER As String = "Select distinct attrvalue from attributes where groupid = 24"

        Dim strGroupName As String = ""
        Dim strQuestionName As String = ""

        Dim strSQL As String
        Dim strDoorSize As String

        Dim FiberGlassTexExcludeSPFilter As String

        ' The glass size question and the Custom width and height questions below are all looked
        ' up in this group.
        If IsSidelite Then
            strGroupName = qgSIDELITEPANEL
        Else
            strGroupName = qgDOORPANEL
        End If

        Dim objQuestion As Question = Nothing
        ' The door size from GetDoorSize(..., True) must equal attr1, and single quotes are
        ' doubled so the value stays inside its SQL literal.
        strDoorSize = GetDoorSize(sourceWindow, True)
        strSQL = OWNTABLENAMEFILTER & " and attr1 = '" & Replace(strDoorSize, "'", "''") & "'"

        'for comercial economy

        If sourceWindow.SeriesID = 20 Then
            ' For series 20 the query is replaced: it keeps only a group 24 row whose attrvalue
            ' equals the door size from GetDoorSize(..., False).
            strDoorSize = GetDoorSize(sourceWindow, False)
            strSQL = "Select distinct attrvalue from attributes where groupid = 24 and attrvalue = '" & Replace(strDoorSize, "'", "''") & "'"

        End If

        ' Stays empty unless a fiberglass texture question is answered; the round-top rule below
        ' only hides answers when this holds a texture other than UNANSWERED or SMOOTH.
        Dim strAnswerToCheck As String
        strAnswerToCheck = ""
        'Set up the DoorPanel Question and SideLite question to filter
        If IsSidelite Then
            ' If the panel has no glass size question, the method leaves the window unchanged.
            If sourceWindow.QuestionGroups(strGroupName).Questions(qSIDELITEGLASSSIZE) IsNot Nothing Then
                objQuestion = sourceWindow.QuestionGroups(strGroupName).Questions(qSIDELITEGLASSSIZE)
            End If
        Else
            If sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANELGLASSSIZE) IsNot Nothing Then
                objQuestion = sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANELGLASSSIZE)
            End If
        End If

        If objQuestion Is Nothing Then
            Exit Sub
        End If

        Dim QCurrentAnswers As AnswerList
        Dim intCount As Integer
        Dim dtData As System.Data.DataTable
        Dim objQuestionTemp As Question
        Dim CurAnsExcludeFilter As String
        ' The texture comes from the Unit Type texture question by default.
        If IsFiberglassSlab(sourceWindow) Then
            objQuestionTemp = Nothing
            If sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE) IsNot Nothing Then
                objQuestionTemp = sourceWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITFIBERGLASSTEXTURE)
            End If

            ' With internal options on, the panel's own slab texture question replaces the Unit
            ' Type one, but only when it is visible and has an answer.
            If IsInternalOptionsEnabled(sourceWindow) Then
                If IsSidelite Then
                    If sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                        If sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE).Visible AndAlso sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE).CurrentAnswer IsNot Nothing Then
                            objQuestionTemp = sourceWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEFIBERGLASSSLABTEXTURE)
                        End If
                    End If
                Else
                    If sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE) IsNot Nothing Then
                        If sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE).Visible AndAlso sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE).CurrentAnswer IsNot Nothing Then
                            objQuestionTemp = sourceWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELFIBERGLASSSLABTEXTURE)
                        End If
                    End If
                End If
            End If

            If objQuestionTemp IsNot Nothing Then
                If objQuestionTemp.CurrentAnswer IsNot Nothing Then

                    strAnswerToCheck = objQuestionTemp.CurrentAnswerBackendName.ToUpper

                    ' Limits the group 446 links to the chosen texture; an UNANSWERED texture
                    ' drops this clause so that links for every texture qualify.
                    CurAnsExcludeFilter = " and attr3 = '" & Replace(objQuestionTemp.CurrentAnswerBackendName, "'", "''") & "'"
                    If objQuestionTemp.CurrentAnswerBackendName.ToUpper = "UNANSWERED" Then CurAnsExcludeFilter = ""

                    ' Keeps rows whose attr1 is a group 25 attr2 equal to the door size and whose
                    ' attrvalue is a group 26 attr2. Both subqueries reach group 446 rows for the
                    ' same door size and texture, and both use GetDoorSize(..., False) even when
                    ' the base query used True.
                    FiberGlassTexExcludeSPFilter = " and attr1 in " & _
                        " (select distinct attr2 from attributes where groupid = 25 " & _
                            "and attr2 = '" & Replace(GetDoorSize(sourceWindow, False), "'", "''") & "'" & _
                            " and attrvalue in (select distinct attr1 from attributes where groupid = 446 " & _
                                "and attr2 = '" & Replace(GetDoorSize(sourceWindow, False), "'", "''") & "' " & CurAnsExcludeFilter & _
                            "))" & _
                        " and AttrValue in (select distinct Attr2 from Attributes where GroupID = 26 " & _
                        "and AttrValue in (select distinct attr1 from attributes where groupid = 446 " & _
                            "and attr2 = '" & Replace(GetDoorSize(sourceWindow, False), "'", "''") & "' " & CurAnsExcludeFilter & _
                        "))"

                    ' Appended to whichever base query was chosen above, including the series 20
                    ' one.
                    strSQL = strSQL & FiberGlassTexExcludeSPFilter
                End If
            End If
        End If

        dtData = Nothing

        ' dtData is read after this call as the query result; if it is still Nothing, only
        ' "Unanswered" stays visible.
        FillAttributeDataset(strSQL, dtData)

        ' The snapshot is taken before hiding, so an answer that an earlier filter hid can't be
        ' shown again here.
        QCurrentAnswers = objQuestion.GetVisibleAnswers
        objQuestion.HideAllAnswers()
        objQuestion.Answers.SetVisible(True, "Unanswered")

        If Not dtData Is Nothing Then

            ' Every row is compared with every snapshot answer by upper-cased backend name, so one
            ' row can match at most one answer name.
            For Each row As DataRow In dtData.Rows
                If Not row Is Nothing Then
                    For intCount = 0 To QCurrentAnswers.Count - 1
                        Dim strAnsText = QCurrentAnswers.Item(intCount).BackendName.ToUpper
                        Dim strMtdAnswer = row.Item(0).ToString.ToUpper
                        If QCurrentAnswers.Item(intCount).BackendName.ToUpper = row.Item(0).ToString.ToUpper Then
                            objQuestion.Answers.SetVisible(True, QCurrentAnswers.Item(intCount).BackendName)

                            ' A matched round-top answer is hidden again when a non-smooth texture
                            ' is set, unless the glass family is BORE NO GLASS.
                            If QCurrentAnswers.Item(intCount).BackendName.ToUpper.Contains("ROUND TOP") Then

                                If strAnswerToCheck <> "" AndAlso strAnswerToCheck <> "UNANSWERED" AndAlso strAnswerToCheck <> "SMOOTH" Then


                                    If IsSidelite Then
                                        If CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY) = "BORE NO GLASS" Then
                                            ' Continue For applies to the inner answer loop, so
                                            ' the round-top answer stays visible and the loop
                                            ' moves on to the next answer.
                                            Continue For
                                        End If

                                    Else
                                        If CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY) = "BORE NO GLASS" Then
                                            Continue For
                                        End If


                                    End If

                                    ' Hides the answer by the row's text, which equals the matched
                                    ' backend name apart from case.
                                    objQuestion.Answers.SetVisible(False, row.Item(0).ToString)
                                End If

                            End If

                        End If
                    Next
                End If
            Next
        End If

        ' For series 20, if no real size matched (only "Unanswered", or nothing, is visible),
        ' Custom is offered and the custom glass dimensions are filled from the door size.
        If sourceWindow.SeriesID = 20 AndAlso objQuestion.VisibleAnswerCount <= 1 Then

            objQuestion.Answers.SetVisible(True, "Custom")
            Dim strWidth As String = ""
            Dim strHeight As String = ""

            Try
                ' For a size such as "36 X 80", IndexOf("X") is 3, so the width is Substring(0, 2)
                ' = "36". The height is "X 80" with the X removed, and Val gives 80. Without an X,
                ' IndexOf returns -1 and Substring throws.
                strWidth = strDoorSize.Substring(0, strDoorSize.IndexOf("X") - 1)
                strHeight = strDoorSize.Substring(strDoorSize.IndexOf("X"))
                strHeight = strHeight.Replace("X", "")

                ' The door-panel custom width and height question names are looked up in
                ' strGroupName, so for a sidelite they are read from the sidelite group. Setting
                ' each value and then locking it fixes the dimension taken from the door size.
                If sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH) IsNot Nothing Then
                    sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH).CurrentFloatValue = Val(strWidth)
                    sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH).Locked = True
                End If

                If sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT) IsNot Nothing Then
                    sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT).CurrentFloatValue = Val(strHeight)
                    sourceWindow.QuestionGroups(strGroupName).Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT).Locked = True
                End If
            Catch ex As Exception

            End Try
            ' The question is forced visible so the Custom answer and the locked dimensions can be
            ' seen.
            If objQuestion.Visible = False Then
                objQuestion.Visible = True
            End If

        End If

        ' With internal options on and only "Unanswered" left, the filter is rerun against the
        ' full group 24 list with no door size or texture clause.
        If IsInternalOptionsEnabled(sourceWindow) Then
            If objQuestion.VisibleAnswerCount = 1 AndAlso objQuestion.Answers.Item("Unanswered").Visible Then
                strSQL = "Select distinct attrvalue from attributes where groupid = 24"
                ' The same dtData variable is passed again and then read as the result of the
                ' broader query.
                FillAttributeDataset(strSQL, dtData)

                ' Uses the full answer list, not the visible snapshot, so answers hidden by
                ' earlier filters can reappear here.
                QCurrentAnswers = objQuestion.Answers
                intCount = 0

                objQuestion.HideAllAnswers()
                objQuestion.Answers.SetVisible(True, "Unanswered")

                If Not dtData Is Nothing Then

                    ' Same matching and round-top rules as the first pass, using the texture
                    ' captured earlier in strAnswerToCheck.
                    For Each row As DataRow In dtData.Rows
                        If Not row Is Nothing Then
                            For intCount = 0 To QCurrentAnswers.Count - 1
                                Dim strAnsText = QCurrentAnswers.Item(intCount).BackendName.ToUpper
                                Dim strMtdAnswer = row.Item(0).ToString.ToUpper
                                If QCurrentAnswers.Item(intCount).BackendName.ToUpper = row.Item(0).ToString.ToUpper Then
                                    objQuestion.Answers.SetVisible(True, QCurrentAnswers.Item(intCount).BackendName)

                                    If QCurrentAnswers.Item(intCount).BackendName.ToUpper.Contains("ROUND TOP") Then

                                        If strAnswerToCheck <> "" AndAlso strAnswerToCheck <> "UNANSWERED" AndAlso strAnswerToCheck <> "SMOOTH" Then


                                            If IsSidelite Then
                                                If CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgSIDELITEPANEL, qSIDELITEGLASSFAMILY) = "BORE NO GLASS" Then
                                                    Continue For
                                                End If

                                            Else
                                                If CSSharedFunctions.GetAnswerBackendName(sourceWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY) = "BORE NO GLASS" Then
                                                    Continue For
                                                End If


                                            End If

                                            objQuestion.Answers.SetVisible(False, row.Item(0).ToString)
                                        End If

                                    End If

                                End If
                            Next
                        End If
                    Next
                End If

            End If
        End If

    End Sub


    ''' <summary>
    ''' Filters the standard glazing method answers by the current glass family, but only for
    ''' economy doors or the ON and QC commodity stock programs. Otherwise it changes nothing.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassSTDGlazingMethod(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        Dim qGlazingMethod As Question = Nothing
        Dim qGlassSize As Question = Nothing

        Dim strGroupName As String = ""
        Dim strGlazingMethodQuestion As String = ""
        Dim strGlazingSizeQuestion As String = ""

        ' Group 545 serves economy doors and group 546 serves both stock programs. The economy
        ' check runs first, so it wins when both apply.
        Dim intGroupID As Integer = 545
        Dim blnIsCommodityNoGlass As Boolean = False

        If IsSidelite Then
            strGroupName = "Sidelite Panel"
            strGlazingMethodQuestion = "Sidelite Standard Glazing Method"
            strGlazingSizeQuestion = "Sidelite Glass Family"
        Else
            strGroupName = "Door Panel"
            strGlazingMethodQuestion = "Standard Glazing Method"
            strGlazingSizeQuestion = "Door Glass Family"
        End If

        blnIsCommodityNoGlass = False
        If isEconomyDoor(sourceWindow) Then
            blnIsCommodityNoGlass = True
            intGroupID = 545
        ElseIf CSSharedFunctions.isCommodityStockProgram(sourceWindow, "ON") Then
            blnIsCommodityNoGlass = True
            intGroupID = 546
        ElseIf CSSharedFunctions.isCommodityStockProgram(sourceWindow, "QC") Then
            blnIsCommodityNoGlass = True
            intGroupID = 546
        End If


        If blnIsCommodityNoGlass Then
            qGlassSize = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingSizeQuestion)
            qGlazingMethod = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingMethodQuestion)


            ' Both questions must exist. And evaluates both operands, which is harmless here
            ' because each side is only a null check.
            If (qGlazingMethod Is Nothing = False) And (qGlassSize Is Nothing = False) Then
                Dim StrSQL As String
                Dim strSQLDoorGlassSize As String = ""

                If qGlassSize.CurrentAnswer IsNot Nothing Then
                    ' The family answer must match attr1; with no family answer every attr2 in the
                    ' group qualifies.
                    strSQLDoorGlassSize = " and attr1 = '" & qGlassSize.CurrentAnswerBackendName.Replace("'", "''") & "'"
                End If

                StrSQL = "SELECT DISTINCT attr2 from Attributes where groupid = " & intGroupID.ToString & strSQLDoorGlassSize

                Dim dtGlazingMethod As System.Data.DataTable = Nothing
                FillAttributeDataset(StrSQL, dtGlazingMethod)

                Dim QCurrentAnswers As AnswerList
                ' Snapshot before hiding, so methods already hidden by other rules stay hidden.
                QCurrentAnswers = qGlazingMethod.GetVisibleAnswers
                qGlazingMethod.HideAllAnswers()
                qGlazingMethod.Answers.SetVisible(True, "Unanswered")

                Dim i As Integer

                If dtGlazingMethod Is Nothing = False Then
                    For Each row As DataRow In dtGlazingMethod.Rows
                        If row Is Nothing = False Then
                            ' "N/A" rows are skipped and never re-show an answer.
                            If row(0).ToString <> "N/A" Then
                                For i = 0 To QCurrentAnswers.Count - 1
                                    If QCurrentAnswers.Item(i).BackendName.ToUpper = row(0).ToString.ToUpper Then
                                        qGlazingMethod.Answers.SetVisible(True, row(0).ToString)

                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group 558 variant of the glazing method filter. It is keyed by the Commodity Door answer and
    ''' the glass family, and it runs for every door type.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassSTDGlazingMethodv2(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        Dim qCommodityOrSS As Question = Nothing

        Dim qGlazingMethod As Question = Nothing
        Dim qGlassSize As Question = Nothing

        qCommodityOrSS = Nothing

        Dim strGroupName As String = ""
        Dim strGlazingMethodQuestion As String = ""
        Dim strGlazingSizeQuestion As String = ""

        Dim intGroupID As Integer = 558

        If IsSidelite Then
            strGroupName = "Sidelite Panel"
            strGlazingMethodQuestion = "Sidelite Standard Glazing Method"
            strGlazingSizeQuestion = "Sidelite Glass Family"
        Else
            strGroupName = "Door Panel"
            strGlazingMethodQuestion = "Standard Glazing Method"
            strGlazingSizeQuestion = "Door Glass Family"
        End If

        ' The Commodity Door question lives in the Unit Type group and may be absent; the attr1
        ' clause below depends on that.
        qCommodityOrSS = CSSharedFunctions.GetQuestion(sourceWindow, "Unit Type", "Commodity Door")
        qGlassSize = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingSizeQuestion)
        qGlazingMethod = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingMethodQuestion)


        If (qGlazingMethod Is Nothing = False) And (qGlassSize Is Nothing = False) Then
            Dim StrSQL As String
            Dim strSQLDoorGlassSize As String = ""

            ' attr1 becomes 'Special Order' for series 20 when the question is missing or
            ' answered. Otherwise it is the commodity answer's backend name. It is left out when
            ' the question is missing on another series, or present but unanswered.
            If qCommodityOrSS Is Nothing = True And sourceWindow.SeriesID = 20 Then
                strSQLDoorGlassSize = strSQLDoorGlassSize & " and attr1 = 'Special Order' "
            Else
                If qCommodityOrSS Is Nothing = False AndAlso qCommodityOrSS.CurrentAnswer Is Nothing = False Then
                    If sourceWindow.SeriesID = 20 Then
                        strSQLDoorGlassSize = strSQLDoorGlassSize & " and attr1 = 'Special Order' "
                    Else
                        strSQLDoorGlassSize = strSQLDoorGlassSize & " and attr1 = '" & qCommodityOrSS.CurrentAnswerBackendName.Replace("'", "''") & "' "

                    End If

                End If
            End If

            ' attr2 in group 558 holds the glass family, and attr3 holds the glazing method that
            ' is selected.
            If qGlassSize.CurrentAnswer Is Nothing = False Then
                strSQLDoorGlassSize = strSQLDoorGlassSize & " and attr2 = '" & qGlassSize.CurrentAnswerBackendName.Replace("'", "''") & "'"
            End If

            ' Internal options drop every clause, so all glazing methods in group 558 can be
            ' offered.
            If IsInternalOptionsEnabled(sourceWindow) Then
                strSQLDoorGlassSize = ""
            End If

            StrSQL = "SELECT DISTINCT attr3 from Attributes where groupid = " & intGroupID.ToString & strSQLDoorGlassSize

            Dim dtGlazingMethod As System.Data.DataTable = Nothing
            FillAttributeDataset(StrSQL, dtGlazingMethod)

            Dim QCurrentAnswers As AnswerList
            ' Same snapshot, hide and re-show pattern as the v1 filter, skipping "N/A" rows.
            QCurrentAnswers = qGlazingMethod.GetVisibleAnswers
            qGlazingMethod.HideAllAnswers()
            qGlazingMethod.Answers.SetVisible(True, "Unanswered")

            Dim i As Integer

            If dtGlazingMethod Is Nothing = False Then
                For Each row As DataRow In dtGlazingMethod.Rows
                    If row Is Nothing = False Then
                        If row(0).ToString <> "N/A" Then
                            For i = 0 To QCurrentAnswers.Count - 1
                                If QCurrentAnswers.Item(i).BackendName.ToUpper = row(0).ToString.ToUpper Then
                                    qGlazingMethod.Answers.SetVisible(True, row(0).ToString)

                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters the standard glazing type answers from group 545 or 546 by the current family and
    ''' glazing method. It acts only for economy doors or the ON and QC stock programs.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassSTDGlazingType(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        Dim qGlazingMethod As Question = Nothing
        Dim qGlassSize As Question = Nothing
        Dim qGlazingType As Question = Nothing

        Dim strGroupName As String = ""
        Dim strGlazingMethodQuestion As String = ""
        Dim strGlazingSizeQuestion As String = ""
        Dim strGlazingTypeQuestion As String = ""

        Dim intGroupID As Integer = 545
        Dim blnIsCommodityNoGlass As Boolean = False

        If IsSidelite Then
            strGroupName = "Sidelite Panel"
            strGlazingMethodQuestion = "Sidelite Standard Glazing Method"
            strGlazingSizeQuestion = "Sidelite Glass Family"
            strGlazingTypeQuestion = "Sidelite Standard Glazing Type"
        Else
            strGroupName = "Door Panel"
            strGlazingMethodQuestion = "Standard Glazing Method"
            strGlazingSizeQuestion = "Door Glass Family"
            strGlazingTypeQuestion = "Standard Glazing Type"
        End If

        blnIsCommodityNoGlass = False

        If isEconomyDoor(sourceWindow) Then
            blnIsCommodityNoGlass = True
            intGroupID = 545
        ElseIf CSSharedFunctions.isCommodityStockProgram(sourceWindow, "ON") Then
            blnIsCommodityNoGlass = True
            intGroupID = 546
        ElseIf CSSharedFunctions.isCommodityStockProgram(sourceWindow, "QC") Then
            blnIsCommodityNoGlass = True
            intGroupID = 546
        End If

        If blnIsCommodityNoGlass Then

            ' qGlazingMethod is assigned the glass family question and qGlassSize the glazing
            ' method question, and the clauses below use them in that role.
            qGlazingMethod = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingSizeQuestion)
            qGlassSize = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingMethodQuestion)
            qGlazingType = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingTypeQuestion)

            If (qGlassSize Is Nothing = False) And (qGlazingMethod Is Nothing = False) And (qGlazingType Is Nothing = False) Then
                Dim StrSQL As String
                Dim strSQLGlazingMethod As String = ""
                Dim strSQLGlazingSizeFilter As String = ""


                ' attr1 is matched to the family answer unless that answer is UNANSWERED.
                If qGlazingMethod.CurrentAnswer Is Nothing = False Then
                    If qGlazingMethod.CurrentAnswerBackendName.ToUpper <> "UNANSWERED" Then
                        strSQLGlazingMethod = " and attr1 = '" & qGlazingMethod.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                End If

                If qGlassSize.CurrentAnswer Is Nothing = False Then
                    ' When the glazing method question is hidden, only rows whose attr2 is 'N/A'
                    ' match. Otherwise attr2 must equal the method answer.
                    If qGlassSize.Visible = False Then
                        strSQLGlazingSizeFilter = " and attr2 = 'N/A'"
                    Else
                        strSQLGlazingSizeFilter = " and attr2 = '" & qGlassSize.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If

                End If

                ' attr3 holds the glazing type in groups 545 and 546.
                StrSQL = "SELECT DISTINCT attr3 from Attributes where groupid = " & intGroupID.ToString & strSQLGlazingMethod & strSQLGlazingSizeFilter

                Dim dtGlazingType As System.Data.DataTable = Nothing
                FillAttributeDataset(StrSQL, dtGlazingType)

                Dim QCurrentAnswers As AnswerList
                ' Snapshot, hide and re-show pattern, skipping "N/A" rows.
                QCurrentAnswers = qGlazingType.GetVisibleAnswers
                qGlazingType.HideAllAnswers()
                qGlazingType.Answers.SetVisible(True, "Unanswered")

                Dim i As Integer

                If dtGlazingType Is Nothing = False Then
                    For Each row As DataRow In dtGlazingType.Rows
                        If row Is Nothing = False Then
                            If row(0).ToString <> "N/A" Then
                                For i = 0 To QCurrentAnswers.Count - 1
                                    If QCurrentAnswers.Item(i).BackendName.ToUpper = row(0).ToString.ToUpper Then
                                        qGlazingType.Answers.SetVisible(True, row(0).ToString)
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Group 558 variant of the glazing type filter, keyed by the commodity answer, family and
    ''' glazing method. It also applies a sidelite rename and hides some types unless internal
    ''' options are on.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassSTDGlazingTypev2(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        Dim qCommodityOrSS As Question = Nothing
        Dim qGlazingMethod As Question = Nothing
        Dim qGlassSize As Question = Nothing
        Dim qGlazingType As Question = Nothing

        qCommodityOrSS = Nothing

        Dim strGroupName As String = ""
        Dim strGlazingMethodQuestion As String = ""
        Dim strGlazingTypeQuestion As String = ""
        Dim strGlazingSizeQuestion As String = ""
        Dim strGlazingSizeCustomQuestion As String = ""

        Dim intGroupID As Integer = 558

        If IsSidelite Then
            strGroupName = "Sidelite Panel"
            strGlazingMethodQuestion = "Sidelite Standard Glazing Method"
            strGlazingSizeQuestion = "Sidelite Glass Family"
            strGlazingTypeQuestion = "Sidelite Standard Glazing Type"
        Else
            strGroupName = "Door Panel"
            strGlazingMethodQuestion = "Standard Glazing Method"
            strGlazingSizeQuestion = "Door Glass Family"
            strGlazingTypeQuestion = "Standard Glazing Type"
        End If

        qCommodityOrSS = CSSharedFunctions.GetQuestion(sourceWindow, "Unit Type", "Commodity Door")

        ' As in the v1 filter, qGlazingMethod holds the family question and qGlassSize the glazing
        ' method question.
        qGlazingMethod = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingSizeQuestion)
        qGlassSize = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingMethodQuestion)
        qGlazingType = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingTypeQuestion)

        If (qGlassSize Is Nothing = False) And (qGlazingMethod Is Nothing = False) And (qGlazingType Is Nothing = False) Then
            Dim StrSQL As String
            Dim strSQLGlazingMethod As String = ""
            Dim strSQLGlazingSizeFilter As String = ""

            ' attr1 follows the same commodity and series 20 rules as the v2 glazing method
            ' filter.
            If qCommodityOrSS Is Nothing = True And sourceWindow.SeriesID = 20 Then
                strSQLGlazingMethod = strSQLGlazingMethod & " and attr1 = 'Special Order' "
            Else
                If qCommodityOrSS Is Nothing = False AndAlso qCommodityOrSS.CurrentAnswer Is Nothing = False Then
                    If sourceWindow.SeriesID = 20 Then
                        strSQLGlazingMethod = strSQLGlazingMethod & " and attr1 = 'Special Order' "
                    Else
                        strSQLGlazingMethod = strSQLGlazingMethod & " and attr1 = '" & qCommodityOrSS.CurrentAnswerBackendName.Replace("'", "''") & "' "
                    End If
                End If
            End If

            ' In group 558, attr2 is the family (skipped when UNANSWERED), attr3 is the glazing
            ' method and attrValue is the glazing type.
            If qGlazingMethod.CurrentAnswer Is Nothing = False Then
                If qGlazingMethod.CurrentAnswerBackendName.ToUpper <> "UNANSWERED" Then
                    strSQLGlazingMethod = strSQLGlazingMethod & " and attr2 = '" & qGlazingMethod.CurrentAnswerBackendName.Replace("'", "''") & "'"
                End If
            End If

            If qGlassSize.CurrentAnswer Is Nothing = False Then
                strSQLGlazingSizeFilter = " and attr3 = '" & qGlassSize.CurrentAnswerBackendName.Replace("'", "''") & "'"
            End If

            ' Internal options clear all clauses, so every glazing type in group 558 qualifies.
            If IsInternalOptionsEnabled(sourceWindow) Then
                strSQLGlazingMethod = ""
                strSQLGlazingSizeFilter = ""

            End If

            StrSQL = "SELECT DISTINCT attrValue from Attributes where groupid = " & intGroupID.ToString & strSQLGlazingMethod & strSQLGlazingSizeFilter

            Dim dtGlazingType As System.Data.DataTable = Nothing
            FillAttributeDataset(StrSQL, dtGlazingType)

            Dim QCurrentAnswers As AnswerList
            QCurrentAnswers = qGlazingType.GetVisibleAnswers
            qGlazingType.HideAllAnswers()
            qGlazingType.Answers.SetVisible(True, "Unanswered")

            Dim i As Integer

            Dim blnDoAction = True
            If dtGlazingType Is Nothing = False Then
                For Each row As DataRow In dtGlazingType.Rows
                    If row Is Nothing = False Then
                        If row(0).ToString <> "N/A" Then

                            Dim strCurrentAnswer As String = ""

                            strCurrentAnswer = row(0).ToString

                            ' On a sidelite, the table value CUSTOM DOOR GLASS is matched to the
                            ' answer named "Custom Sidelite Glass " with its trailing space. The
                            ' lookup-code function maps it back.
                            If IsSidelite = True And strCurrentAnswer.ToUpper = "CUSTOM DOOR GLASS" Then
                                strCurrentAnswer = "Custom Sidelite Glass "
                            End If

                            blnDoAction = True

                            ' DELTA, ESTA and ESQUIRE GLASS rows are ignored unless internal
                            ' options are on, so those answers stay hidden.
                            Select Case strCurrentAnswer.ToUpper
                                Case "DELTA", "ESTA", "Esquire Glass".ToUpper
                                    If IsInternalOptionsEnabled(sourceWindow) = False Then
                                        blnDoAction = False
                                    End If
                            End Select

                            If blnDoAction Then
                                For i = 0 To QCurrentAnswers.Count - 1
                                    ' Matches on the renamed text, so on a sidelite only the
                                    ' custom sidelite answer is shown for that row.
                                    If QCurrentAnswers.Item(i).BackendName.ToUpper = strCurrentAnswer.ToUpper Then
                                        qGlazingType.Answers.SetVisible(True, strCurrentAnswer)
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a key of four segments: commodity, family, glazing method and glazing type, in the
    ''' same order as group 558's attr1, attr2, attr3 and attrValue. Three "::" separators are
    ''' always added, so a missing or unanswered question leaves an empty segment.
    ''' </summary>
    Private Function PanelToSizeFilterGlassSTD_GenerateLookupCode(ByVal sourceWindow As Window, ByVal issidelite As Boolean) As String
        Dim strPart As String = "" 'TO BE BUILD ON YOUR OWN USING SIDE LITE AND DOOR PANEL QUESTIONS

        'DOOR SECTION
        Dim qGlassSize As Question = Nothing
        Dim qGlazingMethod As Question = Nothing
        Dim qGlazingType As Question = Nothing
        Dim qCommodityOrSS As Question = Nothing

        Dim strGroupName As String = ""
        Dim strGlazingMethodQuestion As String = ""
        Dim strGlazingSizeQuestion As String = ""
        Dim strGlazingTypeQuestion As String = ""

        If issidelite Then
            strGroupName = "Sidelite Panel"
            strGlazingMethodQuestion = "Sidelite Standard Glazing Method"
            strGlazingSizeQuestion = "Sidelite Glass Family"
            strGlazingTypeQuestion = "Sidelite Standard Glazing Type"
        Else
            strGroupName = "Door Panel"
            strGlazingMethodQuestion = "Standard Glazing Method"
            strGlazingSizeQuestion = "Door Glass Family"
            strGlazingTypeQuestion = "Standard Glazing Type"
        End If

        ' qGlazingMethod holds the family question and qGlassSize the glazing method question, so
        ' the family comes before the method in the key.
        qGlazingMethod = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingSizeQuestion)
        qGlassSize = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingMethodQuestion)
        qGlazingType = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingTypeQuestion)

        qCommodityOrSS = CSSharedFunctions.GetQuestion(sourceWindow, "Unit Type", "Commodity Door")

        If qCommodityOrSS Is Nothing = False Then
            If qCommodityOrSS.CurrentAnswer Is Nothing = False Then
                ' "Unanswered" becomes empty and "Promo Plus" becomes "Special Order". With
                ' internal options on, the segment is "Special Order" whatever the answer.
                strPart = qCommodityOrSS.CurrentAnswerBackendName.Replace("Unanswered", "").Replace("Promo Plus", "Special Order")

                If IsInternalOptionsEnabled(sourceWindow) Then
                    strPart = "Special Order"
                End If
            End If
        Else
            ' Without a Commodity Door question, series 20 still gets "Special Order"; other
            ' series get an empty first segment.
            If sourceWindow.SeriesID = 20 Then
                strPart = "Special Order"
            End If
        End If

        strPart = strPart & "::"

        If qGlazingMethod Is Nothing = False Then
            If qGlazingMethod.CurrentAnswer Is Nothing = False Then
                strPart = strPart & qGlazingMethod.CurrentAnswerBackendName.Replace("Unanswered", "")
            End If
        End If

        strPart = strPart & "::"

        If qGlassSize Is Nothing = False Then
            If qGlassSize.CurrentAnswer Is Nothing = False Then
                ' A hidden glazing method question that still has an answer contributes "N/A",
                ' matching the 'N/A' rows the filters query when that question is hidden.
                If qGlassSize.Visible = False Then
                    strPart = strPart & "N/A"
                Else
                    strPart = strPart & qGlassSize.CurrentAnswerBackendName.Replace("Unanswered", "")
                End If
            End If
        End If

        strPart = strPart & "::"

        If qGlazingType Is Nothing = False Then
            If qGlazingType.CurrentAnswer Is Nothing = False Then
                If qGlazingType.Visible = False Then
                    strPart = strPart & "N/A"
                Else
                    Dim strCurrentAnswer = qGlazingType.CurrentAnswerBackendName.Replace("Unanswered", "")
                    ' Reverses the sidelite rename so the key uses the table's "Custom Door
                    ' Glass". Example: commodity Promo Plus, family unanswered, method hidden and
                    ' this answer give "Special Order::::N/A::Custom Door Glass".
                    If strCurrentAnswer = "Custom Sidelite Glass " Then
                        strCurrentAnswer = "Custom Door Glass"
                    End If
                    strPart = strPart & strCurrentAnswer
                End If
            End If
        End If

        Return strPart
    End Function


    ''' <summary>
    ''' Filters the Glass Size or Sidelite Glass Size question by family, glazing method and glazing
    ''' type from group 545 or 546. It acts only for economy doors or the ON and QC stock programs.
    ''' </summary>
    Private Sub PanelToSizeFilterGlassSTDGlassSize(ByVal sourceWindow As Window, ByVal IsSidelite As Boolean)

        Dim qGlazingMethod As Question = Nothing
        Dim qGlassSize As Question = Nothing
        Dim qGlazingType As Question = Nothing
        Dim qCurrentGlassSize As Question = Nothing

        Dim strGroupName As String = ""
        Dim strGlazingMethodQuestion As String = ""
        Dim strGlazingSizeQuestion As String = ""
        Dim strGlazingTypeQuestion As String = ""
        Dim strGlazingSizeCurrentQuestion As String = ""

        Dim intGroupID As Integer = 545
        Dim blnIsCommodityNoGlass As Boolean = False

        If IsSidelite Then
            strGroupName = "Sidelite Panel"
            strGlazingMethodQuestion = "Sidelite Standard Glazing Method"
            strGlazingSizeQuestion = "Sidelite Glass Family"
            strGlazingTypeQuestion = "Sidelite Standard Glazing Type"
            strGlazingSizeCurrentQuestion = "Sidelite Glass Size"
        Else
            strGroupName = "Door Panel"
            strGlazingMethodQuestion = "Standard Glazing Method"
            strGlazingSizeQuestion = "Door Glass Family"
            strGlazingTypeQuestion = "Standard Glazing Type"
            strGlazingSizeCurrentQuestion = "Glass Size"
        End If
        blnIsCommodityNoGlass = False

        If isEconomyDoor(sourceWindow) Then
            blnIsCommodityNoGlass = True
            intGroupID = 545
        ElseIf CSSharedFunctions.isCommodityStockProgram(sourceWindow, "ON") Then
            blnIsCommodityNoGlass = True
            intGroupID = 546
        ElseIf CSSharedFunctions.isCommodityStockProgram(sourceWindow, "QC") Then
            blnIsCommodityNoGlass = True
            intGroupID = 546
        End If


        If blnIsCommodityNoGlass Then

            ' qGlazingMethod is the family question, qGlassSize the glazing method question and
            ' qCurrentGlassSize the question whose answers are filtered.
            qGlazingMethod = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingSizeQuestion)
            qGlassSize = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingMethodQuestion)
            qGlazingType = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingTypeQuestion)
            qCurrentGlassSize = CSSharedFunctions.GetQuestion(sourceWindow, strGroupName, strGlazingSizeCurrentQuestion)

            ' All four questions must exist or nothing is changed.
            If (qGlassSize Is Nothing = False) And (qGlazingMethod Is Nothing = False) And (qGlazingType Is Nothing = False) And (qCurrentGlassSize Is Nothing = False) Then
                Dim StrSQL As String
                Dim strSQLGlazingMethod As String = ""
                Dim strSQLGlazingSizeFilter As String = ""
                Dim strSQLGlazingTypeFilter As String = ""

                If qGlazingMethod.CurrentAnswer Is Nothing = False Then
                    If qGlazingMethod.CurrentAnswerBackendName.ToUpper <> "UNANSWERED" Then
                        strSQLGlazingMethod = " and attr1 = '" & qGlazingMethod.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                End If

                If qGlassSize.CurrentAnswer Is Nothing = False Then
                    ' A hidden method or type question that has an answer matches only 'N/A' rows,
                    ' so sizes can be listed for combinations where that step does not apply.
                    If qGlassSize.Visible = False Then
                        strSQLGlazingSizeFilter = " and attr2 = 'N/A'"
                    Else
                        strSQLGlazingSizeFilter = " and attr2 = '" & qGlassSize.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                End If

                If qGlazingType.CurrentAnswer Is Nothing = False Then
                    If qGlazingType.Visible = False Then
                        strSQLGlazingTypeFilter = " and attr3 = 'N/A'"
                    Else
                        strSQLGlazingTypeFilter = " and attr3 = '" & qGlazingType.CurrentAnswerBackendName.Replace("'", "''") & "'"
                    End If
                End If

                ' attrValue holds the glass size; each answered earlier step narrows it through
                ' attr1, attr2 and attr3.
                StrSQL = "SELECT DISTINCT attrValue from Attributes where groupid = " & intGroupID.ToString & strSQLGlazingMethod & strSQLGlazingSizeFilter & strSQLGlazingTypeFilter

                Dim dtGlazingSizeCurrent As System.Data.DataTable = Nothing
                FillAttributeDataset(StrSQL, dtGlazingSizeCurrent)

                Dim QCurrentAnswers As AnswerList
                ' Snapshot, hide and re-show pattern, skipping "N/A" rows; with no result table
                ' only "Unanswered" stays visible.
                QCurrentAnswers = qCurrentGlassSize.GetVisibleAnswers
                qCurrentGlassSize.HideAllAnswers()
                qCurrentGlassSize.Answers.SetVisible(True, "Unanswered")
                Dim i As Integer

                If dtGlazingSizeCurrent Is Nothing = False Then
                    For Each row As DataRow In dtGlazingSizeCurrent.Rows
                        If row Is Nothing = False Then
                            If row(0).ToString <> "N/A" Then
                                For i = 0 To QCurrentAnswers.Count - 1
                                    If QCurrentAnswers.Item(i).BackendName.ToUpper = row(0).ToString.ToUpper Then
                                        qCurrentGlassSize.Answers.SetVisible(True, row(0).ToString)

                                    End If
                                Next
                            End If
                        End If
                    Next
                End If

            End If
        End If
    End Sub


#End Region

End Class
