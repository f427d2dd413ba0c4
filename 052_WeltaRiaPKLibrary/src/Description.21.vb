' Builds the glass part of a window's text description from the visible questions in the window's
' glass question group, in French or English depending on TranslateTo. The first function joins
' "question = answer" pairs for questions with a selected answer, using commas. It adds the custom
' color value in brackets when that applies, and for series 18 it also adds the panel glass
' thickness. The second function covers questions with no selected answer object, such as typed
' values, and joins "question: value" pairs with " | ". Both walk the group's questions in
' collection order and call GenerateDescription_QuestionFormatter on each pair before it is
' appended.
Imports WeltaRia
Imports WeltaRia.CommonLibrary
Imports WeltaRia.User


Partial Public Class Description
    Inherits GeneratedScript_Description


#Region " Question Groups "

#End Region

#Region "Author Generation Script Support"
#Region "Fields"

#End Region

#Region "Methods"


    ''' <summary>
    ''' The function name works as the accumulator. The result is empty when the glass group is
    ''' missing or when no visible question has a usable answer.
    ''' </summary>
    Private Function GenerateDescription_Glass_Slider(ByVal ow As Window) As String

        ' The separator test reads this value's Length, so it has to start empty. Otherwise a
        ' comma could come before the first entry.
        GenerateDescription_Glass_Slider = ""
        Dim qTemp As Question
        Dim sTempQuestionValue, sTempAnswerValue As String
        Dim sAnswerReferenceName As String

        ' When the window has no glass group, the loop is skipped and an empty string is returned.
        If Not ow.QuestionGroups(qgGLASS) Is Nothing Then
            For Each qTemp In ow.QuestionGroups(qgGLASS).Questions
                ' Hidden questions are left out, so only questions the user can see reach the
                ' description.
                If Not qTemp Is Nothing AndAlso TryCast(qTemp, Question).Visible Then

                    If Not qTemp.CurrentAnswer Is Nothing Then

                        'Get the affected answer reference name
                        sAnswerReferenceName = ""
                        ' Upper-casing makes the comparison below ignore case. For example,
                        ' "Unanswered" becomes "UNANSWERED" and the question is skipped.
                        sAnswerReferenceName = qTemp.CurrentAnswer.BackendName.ToUpper
                        sTempAnswerValue = qTemp.CurrentAnswer.StringValue 'Use the display value of the current answer the user selected
                        sTempQuestionValue = qTemp.DisplayName 'Use the display name of the question.

                        'If the selected answer value is UNANSWERED, then ignore it.
                        Select Case sAnswerReferenceName
                            Case "UNANSWERED"
                                Continue For
                        End Select

                        'Custom handling for those inputs that reference another dependent question value
                        Dim QRENAME As String = "" 'Get the dependent question name
                        ' Only "Glass Type" names a dependent question. For every other backend
                        ' name QRENAME stays empty, so no lookup is made.
                        Select Case qTemp.BackendName
                            Case "Glass Type"

                                QRENAME = "Custom Color Type" 'Glass style

                        End Select
                        Dim QUNITS As String = ""  'Get that dependent question value

                        'If there is a dependent question, then get its value
                        If QRENAME <> "" Then
                            ' The dependent value is read only when the chosen answer's backend
                            ' name is "custom" in any case. For example, Glass Type answered
                            ' "Custom" copies the current string value of Custom Color Type into
                            ' QUNITS, if that question exists in the group.
                            Select Case sAnswerReferenceName.ToUpper
                                Case "custom".ToUpper
                                    If Not ow.QuestionGroups(qgGLASS).Questions.Item(QRENAME) Is Nothing Then
                                        QUNITS = ow.QuestionGroups(qgGLASS).Questions.Item(QRENAME).CurrentStringValue
                                    End If
                            End Select
                        End If
                        ' The emptiness check below runs on sTempAnswerValue as it stands after
                        ' this formatter call.
                        GenerateDescription_QuestionFormatter(qgGLASS, qTemp.BackendName, sTempQuestionValue, sTempAnswerValue, qTemp.CurrentAnswer.BackendName)

                        ' An answer with empty display text adds nothing, not even a separator.
                        If sTempAnswerValue <> "" Then
                            ' A comma is added only when something has already been written, so
                            ' two answers read "A = x, B = y".
                            If GenerateDescription_Glass_Slider.Length > 0 Then
                                GenerateDescription_Glass_Slider &= ", "
                            End If

                            ' The French branch translates both the question label and the answer.
                            ' The English branch uses the display strings unchanged.
                            If TranslateTo = WeltaRia.PKLibrary.Description.DescriptionLanguage.French Then

                                If sTempQuestionValue <> "" Then
                                    Dim sTemp As String
                                    sTemp = TranslateValuetoFrench_Question(sTempQuestionValue)

                                    Select Case qTemp.BackendName
                                        ' For the two panel questions, the translated label is
                                        ' shortened to the side alone. For example, "Type de verre
                                        ' du panneau extérieur" becomes "Extérieur".
                                        Case "Exterior Panel Glass Type", "Interior Panel Glass Type"
                                            sTemp = sTemp.Replace("Type de verre ", "")
                                            sTemp = sTemp.Replace("du panneau ", "")
                                            sTemp = sTemp.Replace("intérieur", "Intérieur").Replace("extérieur", "Extérieur")
                                    End Select

                                    GenerateDescription_Glass_Slider = GenerateDescription_Glass_Slider & sTemp & " = " & TranslateValuetoFrench_Answer(sTempAnswerValue)


                                Else
                                    ' When the question has no display name, only the translated
                                    ' answer is written, with no "=".
                                    GenerateDescription_Glass_Slider &= TranslateValuetoFrench_Answer(sTempAnswerValue)
                                End If
                                ' The custom color value goes in brackets after the entry only
                                ' when a dependent question was named and it returned a non-empty
                                ' value.
                                If QRENAME <> "" And QUNITS <> "" Then
                                    GenerateDescription_Glass_Slider &= " (" & QUNITS & ")"
                                End If
                            Else

                                If sTempQuestionValue <> "" Then
                                    Dim sTemp As String
                                    sTemp = sTempQuestionValue
                                    Select Case qTemp.BackendName
                                        Case "Exterior Panel Glass Type", "Interior Panel Glass Type"
                                            ' A display name such as "Exterior Panel Glass Type"
                                            ' is cut to "Exterior", which gives "Exterior =
                                            ' <answer>".
                                            sTemp = sTemp.Replace(" Panel Glass Type", "")
                                    End Select
                                    GenerateDescription_Glass_Slider = GenerateDescription_Glass_Slider & sTemp & " = " & sTempAnswerValue
                                Else
                                    GenerateDescription_Glass_Slider &= sTempAnswerValue
                                End If
                                ' This is the same bracketed custom color suffix as in the French
                                ' branch, so the two branches stay in step.
                                If QRENAME <> "" And QUNITS <> "" Then
                                    GenerateDescription_Glass_Slider &= " (" & QUNITS & ")"
                                End If
                            End If

                            'add Glass thickness for props
                            If ow.SeriesID = 18 Then
                                ' For series 18, each panel type entry gets the display name of
                                ' its matching thickness answer in brackets, but only if that
                                ' thickness question is found and visible. For example, "Exterior
                                ' = <type> (<thickness>)".
                                Select Case qTemp.BackendName
                                    Case "Exterior Panel Glass Type"
                                        Dim qTemp1 As Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, "Exterior Panel Glass Thickness")
                                        If Not qTemp1 Is Nothing AndAlso qTemp1.Visible Then
                                            GenerateDescription_Glass_Slider &= " (" & CSSharedFunctions.GetAnswerDisplayName(ow, qgGLASS, "Exterior Panel Glass Thickness") & ")"
                                        End If
                                    Case "Interior Panel Glass Type"
                                        Dim qTemp2 As Question = CSSharedFunctions.GetQuestion(ow, qgGLASS, "Interior Panel Glass Thickness")
                                        If Not qTemp2 Is Nothing AndAlso qTemp2.Visible Then
                                            GenerateDescription_Glass_Slider &= " (" & CSSharedFunctions.GetAnswerDisplayName(ow, qgGLASS, "Interior Panel Glass Thickness") & ")"
                                        End If
                                End Select
                            End If

                        End If
                    End If

                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' This variant gathers values for visible glass questions that have no selected answer object,
    ''' such as typed values. Custom Color Type is always left out. It writes "label: value" pairs
    ''' separated by " | ", and returns an empty string when the group is missing.
    ''' </summary>
    Private Function GenerateDescription_Glass_Slider_EnergyStar(ByVal ow As Window) As String
        GenerateDescription_Glass_Slider_EnergyStar = ""
        Dim qTemp As Question
        Dim sTempQuestionValue, sTempAnswerValue As String

        If Not ow.QuestionGroups(qgGLASS) Is Nothing Then
            For Each qTemp In ow.QuestionGroups(qgGLASS).Questions
                If Not qTemp Is Nothing AndAlso TryCast(qTemp, Question).Visible Then

                    ' Custom Color Type never appears in this list. In the first function it is
                    ' read only as the dependent value of Glass Type.
                    If qTemp.BackendName <> "Custom Color Type" Then
                        If Not qTemp.CurrentStringValue Is Nothing Then
                            ' Questions that have an answer object are handled by the first
                            ' function. Here only questions without one are used.
                            If qTemp.CurrentAnswer Is Nothing Then

                                'Get the entered value
                                sTempAnswerValue = qTemp.CurrentStringValue
                                If sTempAnswerValue = "" Then
                                    ' An empty string value falls back to the float value's text.
                                    ' For example, a float of 0.5 becomes "0.5", written in the
                                    ' current culture's number format.
                                    sTempAnswerValue = qTemp.CurrentFloatValue.ToString
                                End If
                                sTempQuestionValue = qTemp.DisplayName 'Use the display name of the question.
                                'If the value is empty, then ignore it.
                                Select Case sTempAnswerValue
                                    Case ""
                                        Continue For
                                End Select
                                ' With no answer object available, the entered value is passed
                                ' both as the display answer and as the answer backend name.
                                GenerateDescription_QuestionFormatter(qgGLASS, qTemp.BackendName, sTempQuestionValue, sTempAnswerValue, sTempAnswerValue)

                                If sTempAnswerValue <> "" Then
                                    ' Entries are separated by " | " rather than a comma. For
                                    ' example, "A: 1 | B: 2".
                                    If GenerateDescription_Glass_Slider_EnergyStar.Length > 0 Then
                                        GenerateDescription_Glass_Slider_EnergyStar &= " | "
                                    End If

                                    If TranslateTo = WeltaRia.PKLibrary.Description.DescriptionLanguage.French Then

                                        If sTempQuestionValue <> "" Then
                                            Dim sTemp As String
                                            sTemp = TranslateValuetoFrench_Question(sTempQuestionValue)
                                            Select Case qTemp.BackendName
                                                Case "Exterior Panel Glass Type", "Interior Panel Glass Type"
                                                    sTemp = sTemp.Replace("Type de verre ", "")
                                                    sTemp = sTemp.Replace("du panneau ", "")
                                                    sTemp = sTemp.Replace("intérieur", "Intérieur").Replace("extérieur", "Extérieur")
                                            End Select
                                            ' Only the label is translated here. The entered value
                                            ' is appended unchanged, unlike the answers in the
                                            ' first function.
                                            GenerateDescription_Glass_Slider_EnergyStar = GenerateDescription_Glass_Slider_EnergyStar & sTemp & ": " & sTempAnswerValue
                                        Else
                                            GenerateDescription_Glass_Slider_EnergyStar &= sTempAnswerValue
                                        End If

                                    Else

                                        If sTempQuestionValue <> "" Then
                                            Dim sTemp As String
                                            sTemp = sTempQuestionValue
                                            Select Case qTemp.BackendName
                                                Case "Exterior Panel Glass Type", "Interior Panel Glass Type"
                                                    ' The English label is shortened the same way as in
                                                    ' the first function, but a colon is used in place
                                                    ' of " = ".
                                                    sTemp = sTemp.Replace(" Panel Glass Type", "")
                                            End Select
                                            GenerateDescription_Glass_Slider_EnergyStar = GenerateDescription_Glass_Slider_EnergyStar & sTemp & ": " & sTempAnswerValue
                                        Else
                                            GenerateDescription_Glass_Slider_EnergyStar &= sTempAnswerValue
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            Next
        End If
    End Function


#End Region
#End Region


End Class
