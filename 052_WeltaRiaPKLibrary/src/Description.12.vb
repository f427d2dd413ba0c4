' Translates display values between English and French by looking labels up in pairs of base and
' translation tables. The ToEnglish methods find an ID in a translation table by the given text,
' then read the value from the base table. The ToFrench methods go the other way, from base table
' to translation table. Each dispatcher picks a lookup by TranslationArea and splits "Q = A"
' answers into a question and an answer part. All queries go through FillAttributeDataset, and any
' value that finds no match comes back as given.
Partial Public Class Description
    Inherits GeneratedScript_Description

#Region "ToEnglish"

    Private Function TranslateValuetoEnglish(ByVal strValue As String, ByVal TranslationArea As TranslationAreas) As String

        ' st holds the value that is translated and returned; blank or whitespace-only input skips
        ' every lookup and comes back unchanged.
        Dim st As String = strValue

        '17-Jun-08 (19372)
        'Attempt to translate
        If Len(Trim(st)) > 0 Then

            If strValue.Contains("'") Then
                strValue = strValue.Replace("'", "''")
            End If
            Select Case TranslationArea
                Case TranslationAreas.Answer
                    ' An answer containing "=" is treated as "question = answer", and each side is
                    ' translated with its own lookup instead of translating the whole text.
                    If st.Contains("=") Then
                        'This is a special situation. We have already scrubbed the code and labels. Revised syntax as follows: Q = A
                        'Rather than add additional parameters, I've resorted to doing this at the translation stage.
                        Dim arq() As String = Split(st, "=")
                        ' Only the first two pieces of the split are used, so "Color = Red" gives
                        ' q "Color" and a "Red"; an empty side stays empty and is not looked up.
                        Dim q As String = Trim(arq(0))
                        Dim a As String = Trim(arq(1))
                        If Len(q) > 0 Then
                            q = TranslateValuetoEnglish_Question(q)
                        End If
                        If Len(a) > 0 Then
                            a = TranslateValuetoEnglish_Answer(a)
                        End If
                        ' The result is always rebuilt with single spaces around "=", so
                        ' "Color=Red" comes back as "Color = Red" even when neither side is
                        ' translated.
                        st = q & " = " & a
                    Else
                        Dim tempAnswer As String = st
                        st = TranslateValuetoEnglish_Answer(st)
                    End If

                Case TranslationAreas.Question
                    st = TranslateValuetoEnglish_Question(st)
                Case TranslationAreas.GrilleApp
                    st = TranslateValueToEnglish_GrilleApp(st)
                Case TranslationAreas.GrillePattern
                    st = TranslateValueToEnglish_GrillePattern(st)
                ' Any area that is not Answer, Question, GrilleApp or GrillePattern is translated
                ' as a question group name.
                Case Else
                    st = TranslateValuetoEnglish_Group(st)
            End Select
        End If
        Return st
    End Function
    ''' <summary>
    ''' Resolves a French answer label to its English value in two stages: first it finds AnswerIDs
    ''' whose translated StringValue or DisplayName matches, then it reads StringValue for those IDs
    ''' from the base answer tables. If neither stage yields a non-empty value, it falls back to
    ''' DataAccess.LookupAttribute, and if that is empty too it returns the input.
    ''' </summary>
    Private Function TranslateValuetoEnglish_Answer(ByVal strValue As String) As String

        Dim value As String
        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtAnswerString As DataTable = Nothing
        Dim strSpecAnswerID As String
        Dim strEnglishValue As String = Nothing
        ' Single quotes are doubled so the text can sit inside a quoted SQL literal; for example,
        ' it's becomes it''s.
        strSpecAnswerID = strValue.Replace("'", "''")
        'Check AnswersTranlsations
        sSQL = "SELECT AnswerID FROM AnswersTranslations WHERE StringValue = '" & strSpecAnswerID & "'"
        ' The search runs through AnswersTranslations, then WrappingAnswersTranslations, then
        ' GrilleAppAnswerTranslations, matching StringValue before DisplayName in each; each later
        ' query runs only while the previous result is empty.
        FillAttributeDataset(sSQL, dtRecs)
        ' If dtRecs is Nothing after a query, every later step of the cascade is skipped and the
        ' method goes straight to the LookupAttribute fallback.
        If Not dtRecs Is Nothing Then
            If dtRecs.Rows.Count = 0 Then
                'Check by Display Name
                sSQL = "SELECT AnswerID FROM AnswersTranslations WHERE DisplayName = '" & strSpecAnswerID & "'"
                FillAttributeDataset(sSQL, dtRecs)
            End If
        End If
        If Not dtRecs Is Nothing Then
            If dtRecs.Rows.Count = 0 Then
                'Check WrappingAnswersTranslations
                sSQL = "SELECT AnswerID FROM WrappingAnswersTranslations WHERE StringValue = '" & strSpecAnswerID & "'"
                FillAttributeDataset(sSQL, dtRecs)
                If Not dtRecs Is Nothing Then
                    If dtRecs.Rows.Count = 0 Then
                        'Check by Display Name
                        sSQL = "SELECT AnswerID FROM WrappingAnswersTranslations WHERE DisplayName = '" & strSpecAnswerID & "'"
                        FillAttributeDataset(sSQL, dtRecs)
                    End If
                End If
            End If
        End If
        If Not dtRecs Is Nothing Then
            If dtRecs.Rows.Count = 0 Then
                'Check GrilleAppAnswerTranslations
                sSQL = "SELECT AnswerID FROM GrilleAppAnswerTranslations WHERE StringValue = '" & strSpecAnswerID & "'"
                FillAttributeDataset(sSQL, dtRecs)
                If Not dtRecs Is Nothing Then
                    If dtRecs.Rows.Count = 0 Then
                        'Check by Display Name
                        sSQL = "SELECT AnswerID FROM GrilleAppAnswerTranslations WHERE DisplayName = '" & strSpecAnswerID & "'"
                        FillAttributeDataset(sSQL, dtRecs)
                    End If
                End If
            End If
        End If
        ' Each matching AnswerID is tried in turn against Answers, WrappingAnswers and
        ' GrilleAppAnswer, with each later table queried only when the earlier one returned no
        ' rows.
        If Not dtRecs Is Nothing Then
            sSQL = ""
            For Each drRec As DataRow In dtRecs.Rows
                'Check Answers for translation
                sSQL = "SELECT StringValue FROM Answers WHERE AnswerID = {" & UCase(drRec("AnswerID").ToString) & "}"
                FillAttributeDataset(sSQL, dtAnswerString)
                If Not dtAnswerString Is Nothing Then
                    If dtAnswerString.Rows.Count = 0 Then
                        'Check Wrapping Answers for translation
                        sSQL = "SELECT StringValue FROM WrappingAnswers WHERE AnswerID = {" & UCase(drRec("AnswerID").ToString) & "}"
                        FillAttributeDataset(sSQL, dtAnswerString)
                    End If
                End If
                If Not dtAnswerString Is Nothing Then
                    If dtAnswerString.Rows.Count = 0 Then
                        sSQL = "SELECT StringValue FROM GrilleAppAnswer WHERE AnswerID = {" & UCase(drRec("AnswerID").ToString) & "}"
                        FillAttributeDataset(sSQL, dtAnswerString)
                    End If
                End If
                ' The first non-empty StringValue ends the method; rows with an empty value are
                ' skipped, and the next AnswerID is tried.
                If Not dtAnswerString Is Nothing Then
                    For Each drAnswerString As DataRow In dtAnswerString.Rows
                        If Len(drAnswerString("StringValue").ToString) > 0 Then
                            strEnglishValue = drAnswerString("StringValue").ToString
                            Return strEnglishValue
                        End If
                    Next
                End If
            Next
        End If
        'No translation in Translations table. Check for scrub match in Custom Libraries.
        value = DataAccess.LookupAttribute(strValue, "-", "-", "179")
        If Len(value) > 0 Then
            strValue = value
        End If

        Return strValue
    End Function
    ''' <summary>
    ''' Maps a French grille app DisplayName to English by finding its GAI in GrilleAppTranslations
    ''' and returning the first non-empty DisplayName from GrilleApp for that GAI, or the input when
    ''' there is none.
    ''' </summary>
    Private Function TranslateValueToEnglish_GrilleApp(ByVal strValue As String) As String

        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtGrilleAppTranslationltring As DataTable = Nothing
        Dim strGrilleName As String
        Dim strEnglishValue As String = Nothing
        strGrilleName = strValue.Replace("'", "''")
        sSQL = "Select GAI from GrilleAppTranslations WHERE DisplayName = '" & strGrilleName & "'"
        FillAttributeDataset(sSQL, dtRecs)
        If Not dtRecs Is Nothing Then
            sSQL = ""
            For Each drRec As DataRow In dtRecs.Rows
                ' GAI is inserted without quotes or braces, unlike the IDs in the answer and
                ' question lookups.
                sSQL = "SELECT DisplayName FROM GrilleApp WHERE GAI = " & UCase(drRec("GAI").ToString)
                FillAttributeDataset(sSQL, dtGrilleAppTranslationltring)
                If Not dtGrilleAppTranslationltring Is Nothing Then
                    For Each drGrilleAppTranslation As DataRow In dtGrilleAppTranslationltring.Rows
                        If Len(drGrilleAppTranslation("DisplayName").ToString) > 0 Then
                            strEnglishValue = drGrilleAppTranslation("DisplayName").ToString
                            Return strEnglishValue
                        End If
                    Next
                End If
            Next
        End If

        Return strValue
    End Function
    ''' <summary>
    ''' Works like the GrilleApp lookup, but uses GPI with GrillePatternTranslations and
    ''' GrillePattern.
    ''' </summary>
    Private Function TranslateValueToEnglish_GrillePattern(ByVal strValue As String) As String

        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtGrillePattranslation As DataTable = Nothing
        Dim strGrilleName As String
        Dim strEnglishValue As String = Nothing
        strGrilleName = strValue.Replace("'", "''")
        sSQL = "Select GPI from GrillePatternTranslations WHERE DisplayName = '" & strGrilleName & "'"
        FillAttributeDataset(sSQL, dtRecs)
        If Not dtRecs Is Nothing Then
            sSQL = ""
            For Each drRec As DataRow In dtRecs.Rows
                sSQL = "SELECT DisplayName FROM GrillePattern WHERE GPI = " & UCase(drRec("GPI").ToString)
                FillAttributeDataset(sSQL, dtGrillePattranslation)
                If Not dtGrillePattranslation Is Nothing Then
                    For Each drGrillePatternTranslation As DataRow In dtGrillePattranslation.Rows
                        If Len(drGrillePatternTranslation("DisplayName").ToString) > 0 Then
                            strEnglishValue = drGrillePatternTranslation("DisplayName").ToString
                            Return strEnglishValue
                        End If
                    Next
                End If
            Next
        End If

        Return strValue
    End Function
    ''' <summary>
    ''' Finds QuestionIDs whose translated DisplayName matches, in QuestionsTranslations first and
    ''' then WrappingQuestionsTranslations. It then returns the first non-empty DisplayName from
    ''' Questions or WrappingQuestions for those IDs, or the input.
    ''' </summary>
    Private Function TranslateValuetoEnglish_Question(ByVal strValue As String) As String

        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtRecValue As DataTable = Nothing
        Dim strSpecQuestionID As String
        Dim strEnglishValue As String = Nothing
        strSpecQuestionID = strValue.Replace("'", "''")
        'Check QuestionsTranlsations
        sSQL = "SELECT QuestionID FROM QuestionsTranslations WHERE DisplayName = '" & strSpecQuestionID & "'"
        FillAttributeDataset(sSQL, dtRecs)
        If Not dtRecs Is Nothing Then
            If dtRecs.Rows.Count = 0 Then
                'Check WrappingQuestionsTranlsations
                sSQL = "SELECT QuestionID FROM WrappingQuestionsTranslations WHERE DisplayName = '" & strSpecQuestionID & "'"
                FillAttributeDataset(sSQL, dtRecs)
            End If
        End If
        ' For each ID, WrappingQuestions is read only when Questions has no row for that ID.
        If Not dtRecs Is Nothing Then
            sSQL = ""
            For Each drRec As DataRow In dtRecs.Rows
                'Check Questions for translation
                sSQL = "SELECT DisplayName FROM Questions WHERE QuestionID = {" & UCase(drRec("QuestionID").ToString) & "}"
                FillAttributeDataset(sSQL, dtRecValue)
                If Not dtRecValue Is Nothing Then
                    If dtRecValue.Rows.Count = 0 Then
                        'Check Wrapping Questions for translation
                        sSQL = "SELECT DisplayName FROM WrappingQuestions WHERE QuestionID = {" & UCase(drRec("QuestionID").ToString) & "}"
                        FillAttributeDataset(sSQL, dtRecValue)
                    End If
                End If
                If Not dtRecValue Is Nothing Then
                    For Each drTranslation As DataRow In dtRecValue.Rows
                        If Len(drTranslation("DisplayName").ToString) > 0 Then
                            strEnglishValue = drTranslation("DisplayName").ToString
                            Return strEnglishValue
                        End If
                    Next
                End If
            Next
        End If

        Return strValue
    End Function
    ''' <summary>
    ''' Maps a translated group name back to its base GroupName. Names containing "Wrapping - " use
    ''' the wrapping group tables; all others use the regular ones. The input is returned when no
    ''' non-empty name is found.
    ''' </summary>
    Private Function TranslateValuetoEnglish_Group(ByVal strValue As String) As String

        Dim s As String
        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtRecValue As DataTable = Nothing
        Dim strSpecGroupID As String
        Dim strEnglishValue As String = Nothing
        strSpecGroupID = strValue.Replace("'", "''")
        'Check QuestionGroupsTranslations
        If strValue.Contains("Wrapping - ") Then
            sSQL = "SELECT GroupID FROM WrappingQuestionGroupsTranslations WHERE GroupName = '" & strSpecGroupID & "'"
        Else
            sSQL = "SELECT GroupID FROM QuestionGroupsTranslations  WHERE GroupName = '" & strSpecGroupID & "'"
        End If
        FillAttributeDataset(sSQL, dtRecs)
        If Not dtRecs Is Nothing Then
            For Each drRec As DataRow In dtRecs.Rows
                'Check Questions Groups for translation
                If strValue.Contains("Wrapping - ") Then
                    sSQL = "SELECT GroupName FROM WrappingQuestionGroups WHERE GroupID = {" & UCase(drRec("GroupID").ToString) & "}"
                Else
                    sSQL = "SELECT GroupName FROM QuestionGroups WHERE GroupID = {" & UCase(drRec("GroupID").ToString) & "}"
                End If
                FillAttributeDataset(sSQL, dtRecValue)
                If Not dtRecValue Is Nothing Then
                    For Each drTranslation As DataRow In dtRecValue.Rows
                        s = drTranslation("GroupName").ToString
                        If Len(s) > 0 Then
                            strEnglishValue = s
                            Return strEnglishValue
                        End If
                    Next
                End If
            Next
        End If

        Return strValue
    End Function

#End Region

#Region "ToFrench"
    ''' <summary>
    ''' Mirrors TranslateValuetoEnglish for the French direction, dispatching on TranslationArea. It
    ''' adds a second attempt for answers containing double quotes when the whole-text lookup
    ''' returns them unchanged.
    ''' </summary>
    Private Function TranslateValuetoFrench(ByVal strString As String, ByVal TranslationArea As TranslationAreas) As String

        Dim st As String = strString

        '17-Jun-08 (19372)
        'Attempt to translate
        If Len(Trim(st)) > 0 Then

            Select Case TranslationArea
                Case TranslationAreas.Answer
                    ' Same "question = answer" split as the English path: each trimmed, non-empty
                    ' side is translated separately, and the pieces are joined with " = ".
                    If st.Contains("=") Then
                        'This is a special situation. We have already scrubbed the code and labels. Revised syntax as follows: Q = A
                        'Rather than add additional parameters, I've resorted to doing this at the translation stage.
                        Dim arq() As String = Split(st, "=")
                        Dim q As String = Trim(arq(0))
                        Dim a As String = Trim(arq(1))
                        If Len(q) > 0 Then
                            q = TranslateValuetoFrench_Question(q)
                        End If
                        If Len(a) > 0 Then
                            a = TranslateValuetoFrench_Answer(a)
                        End If
                        st = q & " = " & a
                    Else
                        'This is a special situation. We have already scrubbed the code and labels. If the syntax contains quotes,
                        'do not translate the entire answer, find the value, translate, and then reinsert it.
                        Dim tempAnswer As String = st
                        ' tempAnswer keeps the untranslated text, so the result can be compared
                        ' with it to tell whether the lookup changed anything.
                        st = TranslateValuetoFrench_Answer(st)
                        ' The quoted-value retry runs only when the whole-text lookup returned the
                        ' text unchanged and that text contains a double quote.
                        If tempAnswer IsNot Nothing AndAlso tempAnswer = st AndAlso tempAnswer.Contains("""") Then
                            'Original
                            Dim symbolSplit() As String = tempAnswer.Split(New Char() {""""c})
                            st = Trim(symbolSplit(0)) & """" & " " & TranslateValuetoFrench_Answer(Trim(symbolSplit(1)))
                            ' In the Finish "Oak" example, the original ends with a quote, so a
                            ' closing quote is appended to the rebuilt text.
                            If tempAnswer.EndsWith("""") AndAlso Not st.EndsWith("""") Then
                                'If the last character of the original syntax was a quote and the translated is not, close the quotes and append.
                                st = st & """"
                            End If
                        End If
                    End If
                Case TranslationAreas.Question
                    st = TranslateValuetoFrench_Question(st)
                Case TranslationAreas.GrilleApp
                    st = TranslateValueToFrench_GrilleApp(st)
                Case TranslationAreas.GrillePattern
                    st = TranslateValueToFrench_GrillePattern(st)
                ' Any other area is translated as a question group name.
                Case Else
                    st = TranslateValuetoFrench_Group(st)
            End Select
        End If
        Return st

    End Function
    ''' <summary>
    ''' Resolves an English answer to French in two stages. First it finds AnswerIDs in Answers,
    ''' WrappingAnswers, GrilleAppAnswer and GrillePatternAnswer by StringValue and then
    ''' DisplayName. It then reads the translated StringValue for those IDs from the matching
    ''' translation tables. Query errors are swallowed, and the method falls back to LookupAttribute
    ''' and then to the original text.
    ''' </summary>
    Private Function TranslateValuetoFrench_Answer(ByVal strString As String) As String

        ' strOriginal keeps the unescaped text, because strString is rewritten with doubled quotes
        ' for the SQL queries.
        Dim strOriginal As String = strString
        If strString.Contains("'") Then
            strString = strString.Replace("'", "''")
        End If

        Dim value As String
        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtAnswerString As DataTable = Nothing

        Try
            'Locate the Language Independent stringvalue of the Answer in the Answers Table
            sSQL = "SELECT AnswerID FROM Answers WHERE StringValue = '" & strString & "'"
            FillAttributeDataset(sSQL, dtRecs)
        Catch ex As Exception
            ' A failed first query leaves dtRecs as Nothing, which makes every later block of the
            ' search a no-op.
            dtRecs = Nothing
        End Try

        ' Errors in later blocks are swallowed and leave dtRecs as it was, so the method still
        ' continues to the translation stage and the fallback.
        Try
            If Not dtRecs Is Nothing Then
                If dtRecs.Rows.Count = 0 Then
                    'Locate the Language Independent DISPNAME of the Answer in the Answers Table
                    sSQL = "SELECT AnswerID FROM Answers WHERE DisplayName = '" & strString & "'"
                    FillAttributeDataset(sSQL, dtRecs)
                End If
            End If
        Catch ex As Exception
            'Do nothing
        End Try


        Try
            If Not dtRecs Is Nothing Then
                If dtRecs.Rows.Count = 0 Then
                    'Locate the Language Independent stringvalue of the Answer in the WrappingAnswers Table
                    sSQL = "SELECT AnswerID FROM WrappingAnswers WHERE StringValue = '" & strString & "'"
                    FillAttributeDataset(sSQL, dtRecs)
                    If Not dtRecs Is Nothing Then
                        If dtRecs.Rows.Count = 0 Then
                            'Locate the Language Independent DISPNAME of the Answer in the WrappingAnswers Table
                            sSQL = "SELECT AnswerID FROM WrappingAnswers WHERE DisplayName = '" & strString & "'"
                            FillAttributeDataset(sSQL, dtRecs)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            'Do nothing
        End Try

        Try
            If Not dtRecs Is Nothing Then
                If dtRecs.Rows.Count = 0 Then
                    'Locate the Language Independent stringvalue of the Answer in the GrilleAppAnswer Table
                    sSQL = "SELECT AnswerID FROM GrilleAppAnswer WHERE StringValue = '" & strString & "'"
                    FillAttributeDataset(sSQL, dtRecs)
                    If Not dtRecs Is Nothing Then
                        If dtRecs.Rows.Count = 0 Then
                            'Locate the Language Independent DISPNAME of the Answer in the GrilleAppAnswer Table
                            sSQL = "SELECT AnswerID FROM GrilleAppAnswer WHERE DisplayName = '" & strString & "'"
                            FillAttributeDataset(sSQL, dtRecs)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            'Do nothing
        End Try

        ' GrillePatternAnswer is searched only in this direction; the English answer lookup has no
        ' grille pattern step.
        Try
            If Not dtRecs Is Nothing Then
                If dtRecs.Rows.Count = 0 Then
                    'Locate the Language Independent stringvalue of the Answer in the GrillePatternAnswer Table
                    sSQL = "SELECT AnswerID FROM GrillePatternAnswer WHERE StringValue = '" & strString & "'"
                    FillAttributeDataset(sSQL, dtRecs)
                    If Not dtRecs Is Nothing Then
                        If dtRecs.Rows.Count = 0 Then
                            'Locate the Language Independent DISPNAME of the Answer in the GrillePatternAnswer Table
                            sSQL = "SELECT AnswerID FROM GrillePatternAnswer WHERE DisplayName = '" & strString & "'"
                            FillAttributeDataset(sSQL, dtRecs)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            'Do nothing
        End Try


        ' For each AnswerID, the method tries AnswersTranslations, WrappingAnswersTranslations,
        ' GrilleAppAnswerTranslations and then GrillePatternAnswerTranslations, querying each
        ' later table only when the earlier one returned no rows.
        If Not dtRecs Is Nothing Then
            sSQL = ""
            For Each drRec As DataRow In dtRecs.Rows
                ' An exception while handling one ID is swallowed, and the loop moves on to the
                ' next AnswerID.
                Try
                    'Check Answers for translation
                    sSQL = "SELECT StringValue FROM AnswersTranslations WHERE AnswerID = {" & UCase(drRec("AnswerID").ToString) & "}"
                    FillAttributeDataset(sSQL, dtAnswerString)
                    If Not dtAnswerString Is Nothing Then
                        If dtAnswerString.Rows.Count = 0 Then
                            'Check Wrapping Answers for translation
                            sSQL = "SELECT StringValue FROM WrappingAnswersTranslations WHERE AnswerID = {" & UCase(drRec("AnswerID").ToString) & "}"
                            FillAttributeDataset(sSQL, dtAnswerString)
                        End If
                    End If
                    If Not dtAnswerString Is Nothing Then
                        If dtAnswerString.Rows.Count = 0 Then
                            sSQL = "SELECT StringValue FROM GrilleAppAnswerTranslations WHERE AnswerID = {" & UCase(drRec("AnswerID").ToString) & "}"
                            FillAttributeDataset(sSQL, dtAnswerString)
                        End If
                    End If
                    If Not dtAnswerString Is Nothing Then
                        If dtAnswerString.Rows.Count = 0 Then
                            sSQL = "SELECT StringValue FROM GrillePatternAnswerTranslations WHERE AnswerID = {" & UCase(drRec("AnswerID").ToString) & "}"
                            FillAttributeDataset(sSQL, dtAnswerString)
                        End If
                    End If
                    If Not dtAnswerString Is Nothing Then
                        For Each drAnswerString As DataRow In dtAnswerString.Rows
                            If Len(drAnswerString("StringValue").ToString) > 0 Then
                                Return drAnswerString("StringValue").ToString
                            End If
                        Next
                    End If
                Catch ex As Exception
                    'Do nothing
                End Try
            Next
        End If

        'No translation in Translations table. Check for scrub match in Custom Libraries.
        strString = strOriginal
        ' strString is restored to the unescaped original before the fallback, so LookupAttribute
        ' and the final return never see doubled quotes.
        value = DataAccess.LookupAttribute(strString, "-", "-", "179")
        If Len(value) > 0 Then
            strString = value
        End If

        Return strString
    End Function
    ''' <summary>
    ''' Finds the GAI of an English grille app DisplayName in GrilleApp and returns the first
    ''' non-empty DisplayName from GrilleAppTranslations, or the input. Unlike the other French
    ''' lookups, these queries have no Try/Catch.
    ''' </summary>
    Private Function TranslateValueToFrench_GrilleApp(ByVal strString As String) As String

        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtGrilleAppTranslationltring As DataTable = Nothing
        sSQL = "Select GAI from GrilleApp WHERE DisplayName = '" & strString.Replace("'", "''") & "'"
        FillAttributeDataset(sSQL, dtRecs)
        If Not dtRecs Is Nothing Then
            sSQL = ""
            For Each drRec As DataRow In dtRecs.Rows
                sSQL = "SELECT DisplayName FROM GrilleAppTranslations WHERE GAI = " & UCase(drRec("GAI").ToString)
                FillAttributeDataset(sSQL, dtGrilleAppTranslationltring)
                If Not dtGrilleAppTranslationltring Is Nothing Then
                    For Each drGrilleAppTranslation As DataRow In dtGrilleAppTranslationltring.Rows
                        If Len(drGrilleAppTranslation("DisplayName").ToString) > 0 Then
                            Return drGrilleAppTranslation("DisplayName").ToString
                        End If
                    Next
                End If
            Next
        End If

        Return strString
    End Function
    ''' <summary>
    ''' Same two-step lookup as the GrilleApp version, using GPI with GrillePattern and
    ''' GrillePatternTranslations.
    ''' </summary>
    Private Function TranslateValueToFrench_GrillePattern(ByVal strString As String) As String

        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtGrillePattranslation As DataTable = Nothing
        sSQL = "Select GPI from GrillePattern WHERE DisplayName = '" & strString.Replace("'", "''") & "'"
        FillAttributeDataset(sSQL, dtRecs)
        If Not dtRecs Is Nothing Then
            sSQL = ""
            For Each drRec As DataRow In dtRecs.Rows
                sSQL = "SELECT DisplayName FROM GrillePatternTranslations WHERE GPI = " & UCase(drRec("GPI").ToString)
                FillAttributeDataset(sSQL, dtGrillePattranslation)
                If Not dtGrillePattranslation Is Nothing Then
                    For Each drGrillePatternTranslation As DataRow In dtGrillePattranslation.Rows
                        If Len(drGrillePatternTranslation("DisplayName").ToString) > 0 Then
                            Return drGrillePatternTranslation("DisplayName").ToString
                        End If
                    Next
                End If
            Next
        End If

        Return strString
    End Function
    ''' <summary>
    ''' Finds QuestionIDs in Questions and then in WrappingQuestions by DisplayName, then returns
    ''' the first non-empty DisplayName from QuestionsTranslations or WrappingQuestionsTranslations.
    ''' Any error ends that step quietly, and the input is returned unchanged.
    ''' </summary>
    Private Function TranslateValuetoFrench_Question(ByVal strString As String) As String

        Dim sSQL As String
        Dim dtRecs As DataTable = Nothing
        Dim dtRecValue As DataTable = Nothing

        ' If this query throws, dtRecs stays Nothing, so the remaining steps do nothing and the
        ' method returns the input.
        Try
            'Locate the Language Independent DISPNAMESTRING of the Question in the Questions Table
            sSQL = "SELECT QuestionID FROM Questions WHERE DisplayName = '" & strString.Replace("'", "''") & "'"
            FillAttributeDataset(sSQL, dtRecs)
        Catch ex As Exception
            'Do nothing
        End Try


        Try
            If Not dtRecs Is Nothing Then
                If dtRecs.Rows.Count = 0 Then
                    'Locate the Language Independent DISPNAMESTRING of the Question in the WrappingQuestions Table
                    sSQL = "SELECT QuestionID FROM WrappingQuestions WHERE DisplayName = '" & strString.Replace("'", "''") & "'"
                    FillAttributeDataset(sSQL, dtRecs)
                End If
            End If
        Catch ex As Exception
            'Do nothing
        End Try

        ' A single Try covers the whole loop, so an error for one QuestionID stops the search for
        ' all later IDs.
        Try
            If Not dtRecs Is Nothing Then
                sSQL = ""
                For Each drRec As DataRow In dtRecs.Rows
                    'Check Questions for translation
                    sSQL = "SELECT DisplayName FROM QuestionsTranslations WHERE QuestionID = {" & UCase(drRec("QuestionID").ToString) & "}"
                    FillAttributeDataset(sSQL, dtRecValue)
                    If Not dtRecValue Is Nothing Then
                        If dtRecValue.Rows.Count = 0 Then
                            'Check Wrapping Questions for translation
                            sSQL = "SELECT DisplayName FROM WrappingQuestionsTranslations WHERE QuestionID = {" & UCase(drRec("QuestionID").ToString) & "}"
                            FillAttributeDataset(sSQL, dtRecValue)
                        End If
                    End If
                    If Not dtRecValue Is Nothing Then
                        For Each drTranslation As DataRow In dtRecValue.Rows
                            If Len(drTranslation("DisplayName").ToString) > 0 Then
                                Return drTranslation("DisplayName").ToString
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            'Do nothing
        End Try

        Return strString
    End Function
    ''' <summary>
    ''' Looks up a window set in WindowSets joined to WindowSetsTranslations and returns a column of
    ''' the joined row chosen by rowindex. If no row has a non-empty value in that column, the input
    ''' is returned.
    ''' </summary>
    Private Function TranslateValuetoFrench_WindowSets(ByVal strString As String, Optional ByVal rowindex As Integer = 2) As String
        Dim sSQL As String = ""
        Dim dtRecs As DataTable = Nothing
        Dim drRec As DataRow
        ' rowindex picks both the matched column and the returned column. The default 2 matches
        ' NAME and returns NameFR; any other value matches DISPNAME and returns the column at that
        ' index (3 gives DISPNAMEFR).
        If rowindex = 2 Then
            ' Only translation rows with LCID 12, the French language identifier, are joined.
            sSQL = "SELECT WindowSets.NAME, WindowSets.DISPNAME, WindowSetsTranslations.Name AS NameFR, WindowSetsTranslations.DISPNAME AS DISPNAMEFR FROM WindowSets INNER JOIN WindowSetsTranslations ON WindowSets.WindowSetID = WindowSetsTranslations.WindowSetID WHERE (WindowSetsTranslations.LCID = 12 and WindowSets.NAME = '" & strString.Replace("'", "''") & "')"
        Else
            sSQL = "SELECT WindowSets.NAME, WindowSets.DISPNAME, WindowSetsTranslations.Name AS NameFR, WindowSetsTranslations.DISPNAME AS DISPNAMEFR FROM WindowSets INNER JOIN WindowSetsTranslations ON WindowSets.WindowSetID = WindowSetsTranslations.WindowSetID WHERE (WindowSetsTranslations.LCID = 12 and WindowSets.DISPNAME = '" & strString.Replace("'", "''") & "')"
        End If
        FillAttributeDataset(sSQL, dtRecs)
        If Not dtRecs Is Nothing Then
            ' Every row is visited, so the last non-empty value wins, unlike the other lookups,
            ' which return the first match.
            For Each drRec In dtRecs.Rows
                If drRec(rowindex).ToString <> "" Then
                    strString = drRec(rowindex).ToString
                End If
            Next
        End If
        Return strString
    End Function
    ''' <summary>
    ''' Translates a group name to French through QuestionGroups or WrappingQuestionGroups and their
    ''' translation tables. Before the lookup, it applies two name aliases and strips the "Wrapping
    ''' - " text. The first non-empty translated GroupName is returned, and the input is returned
    ''' when there is none.
    ''' </summary>
    Private Function TranslateValuetoFrench_Group(ByVal strString As String) As String

        Dim dtGroup As DataTable = Nothing
        Dim dtTranslation As DataTable = Nothing
        Dim strSpecGroup As String
        strSpecGroup = strString.Replace("'", "''")
        ' Aliases are applied after quote escaping: "Panel" is searched as "Door Panel", and
        ' "Color Finish" as the qgCOLORANDFINISH value.
        If strSpecGroup = "Panel" Then strSpecGroup = "Door Panel"
        If strSpecGroup = "Color Finish" Then
            strSpecGroup = qgCOLORANDFINISH
        End If

        Try
            ' The choice of table is made on the original strString, and the "Wrapping - " text is
            ' removed from the searched name, so "Wrapping - Hinge" is looked up as "Hinge".
            If strString.Contains("Wrapping - ") Then
                strSpecGroup = "SELECT GroupID FROM WrappingQuestionGroups WHERE GroupName = '" & Replace(strSpecGroup, "Wrapping - ", "") & "'"
            Else
                strSpecGroup = "SELECT GroupID FROM QuestionGroups WHERE GroupName = '" & strSpecGroup & "'"
            End If
            FillAttributeDataset(strSpecGroup, dtGroup)
        Catch ex As Exception
            'Do nothing
        End Try

        ' strSpecGroup now holds the SQL text rather than the group name, and it is reused for
        ' each translation query.
        If Not dtGroup Is Nothing Then
            'Check QuestionGroupsTranslations
            strSpecGroup = ""
            Try
                For Each drRec As DataRow In dtGroup.Rows
                    'Check Questions Groups for translation
                    If strString.Contains("Wrapping - ") Then
                        strSpecGroup = "SELECT GroupName FROM WrappingQuestionGroupsTranslations WHERE GroupID = {" & UCase(drRec("GroupID").ToString) & "}"
                    Else
                        strSpecGroup = "SELECT GroupName FROM QuestionGroupsTranslations WHERE GroupID = {" & UCase(drRec("GroupID").ToString) & "}"
                    End If
                    FillAttributeDataset(strSpecGroup, dtTranslation)
                    If Not dtTranslation Is Nothing Then
                        For Each drTranslation As DataRow In dtTranslation.Rows
                            Dim strValue As String = drTranslation("GroupName").ToString
                            If Len(strValue) > 0 Then
                                Return strValue
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
                'Do nothing
            End Try
        End If

        ' The unescaped input, not the aliased or prefix-stripped name, is returned when no
        ' translation is found.
        Return strString
    End Function

#End Region

End Class
