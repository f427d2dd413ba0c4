' Builds pieces of a product description from a Window's door, sidelite and frame answers, in
' English or French depending on the shared TranslateTo setting. The Energy Star methods print six
' rating fields joined by " | ", but only when the panel's model question is visible. The frame
' methods walk the frame question group and pass each answered question through
' GenerateDescription_QuestionFormatter, which rewrites or blanks names and answers using
' attribute rows. They then join the answers that are left with commas. GenerateDescription_Frame2
' also collects dimension answers into locals during its loop, assembles them afterwards, and uses
' dec2frac to print inch values as reduced fractions.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports ZALDETIA.Interface

Partial Public Class Description
    Inherits GeneratedScript_Description


#Region "Question Groups"

#End Region

#Region "Questions"

#End Region

#Region "Energy Star"

#End Region

    ''' <summary>
    ''' Returns one line such as "Name: value | Name: value | ..." made of the model field followed
    ''' by five rating fields from the "Door Panel" group, or an empty string when the model
    ''' question is hidden.
    ''' </summary>
    Private Function GenerateDescription_EnergyStarDoor(ByVal MainPan As Window) As String
        Dim DescriptionLine As String = ""

        ' Any exception, for example a lookup that returns Nothing, stops the build silently, and
        ' whatever text was gathered up to that point is returned, which may be empty.
        Try
            Dim q As Question = GetQuestion(MainPan, "Door Panel", qDOORPANEL__MODEL_NRCAN)
            ' The visibility of the model question alone decides whether the other five rating
            ' fields are read at all.
            If q.Visible = True Then
                Dim qUValueMetric, qUValueImperial, qSolarHeatGainCoefficient, qVisibleTransmittance, qZone As Question
                qUValueMetric = GetQuestion(MainPan, "Door Panel", qDOORPANEL__U_VALUE_METRIC)
                qUValueImperial = GetQuestion(MainPan, "Door Panel", qDOORPANEL__U_VALUE_IMPERIAL)
                qSolarHeatGainCoefficient = GetQuestion(MainPan, "Door Panel", qDOORPANEL__SOLAR_HEAT_GAIN_COEFFICIENT)
                qVisibleTransmittance = GetQuestion(MainPan, "Door Panel", qDOORPANEL__VISIBLE_TRANSMITTANCE)
                qZone = GetQuestion(MainPan, "Door Panel", qDOORPANEL__ZONE)

                ' In French only the display names go through the translator; the values are
                ' appended as they are, with floats converted to text by string concatenation.
                If TranslateTo = DescriptionLanguage.French Then
                    DescriptionLine &= TranslateValuetoFrench_Question(q.DisplayName) & ": " & q.CurrentStringValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qUValueMetric.DisplayName) & ": " & qUValueMetric.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qUValueImperial.DisplayName) & ": " & qUValueImperial.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qSolarHeatGainCoefficient.DisplayName) & ": " & qSolarHeatGainCoefficient.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qVisibleTransmittance.DisplayName) & ": " & qVisibleTransmittance.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qZone.DisplayName) & ": " & qZone.CurrentStringValue
                Else
                    DescriptionLine &= q.DisplayName & ": " & q.CurrentStringValue
                    DescriptionLine &= " | " & qUValueMetric.DisplayName & ": " & qUValueMetric.CurrentFloatValue
                    DescriptionLine &= " | " & qUValueImperial.DisplayName & ": " & qUValueImperial.CurrentFloatValue
                    DescriptionLine &= " | " & qSolarHeatGainCoefficient.DisplayName & ": " & qSolarHeatGainCoefficient.CurrentFloatValue
                    DescriptionLine &= " | " & qVisibleTransmittance.DisplayName & ": " & qVisibleTransmittance.CurrentStringValue
                    DescriptionLine &= " | " & qZone.DisplayName & ": " & qZone.CurrentStringValue
                End If
            End If
        Catch ex As Exception

        End Try
        Return DescriptionLine
    End Function

    ''' <summary>
    ''' Same layout and failure handling as the door version, but every question comes from the
    ''' "Sidelite Panel" group and uses the sidelite question names.
    ''' </summary>
    Private Function GenerateDescription_EnergyStarSidelite(ByVal MainPan As Window) As String
        Dim DescriptionLine As String = ""

        Try
            Dim q As Question = GetQuestion(MainPan, "Sidelite Panel", qSIDELITE__MODEL_NRCAN)
            If q.Visible = True Then
                Dim qUValueMetric, qUValueImperial, qSolarHeatGainCoefficient, qVisibleTransmittance, qZone As Question
                qUValueMetric = GetQuestion(MainPan, "Sidelite Panel", qSIDELITE__U_VALUE_METRIC)
                qUValueImperial = GetQuestion(MainPan, "Sidelite Panel", qSIDELITE__U_VALUE_IMPERIAL)
                qSolarHeatGainCoefficient = GetQuestion(MainPan, "Sidelite Panel", qSIDELITE__SOLAR_HEAT_GAIN_COEFFICIENT)
                qVisibleTransmittance = GetQuestion(MainPan, "Sidelite Panel", qSIDELITE__VISIBLE_TRANSMITTANCE)
                qZone = GetQuestion(MainPan, "Sidelite Panel", qSIDELITE__ZONE)

                If TranslateTo = DescriptionLanguage.French Then
                    DescriptionLine &= TranslateValuetoFrench_Question(q.DisplayName) & ": " & q.CurrentStringValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qUValueMetric.DisplayName) & ": " & qUValueMetric.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qUValueImperial.DisplayName) & ": " & qUValueImperial.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qSolarHeatGainCoefficient.DisplayName) & ": " & qSolarHeatGainCoefficient.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qVisibleTransmittance.DisplayName) & ": " & qVisibleTransmittance.CurrentFloatValue
                    DescriptionLine &= " | " & TranslateValuetoFrench_Question(qZone.DisplayName) & ": " & qZone.CurrentStringValue
                Else
                    DescriptionLine &= q.DisplayName & ": " & q.CurrentStringValue
                    DescriptionLine &= " | " & qUValueMetric.DisplayName & ": " & qUValueMetric.CurrentFloatValue
                    DescriptionLine &= " | " & qUValueImperial.DisplayName & ": " & qUValueImperial.CurrentFloatValue
                    DescriptionLine &= " | " & qSolarHeatGainCoefficient.DisplayName & ": " & qSolarHeatGainCoefficient.CurrentFloatValue
                    DescriptionLine &= " | " & qVisibleTransmittance.DisplayName & ": " & qVisibleTransmittance.CurrentStringValue
                    DescriptionLine &= " | " & qZone.DisplayName & ": " & qZone.CurrentStringValue
                End If
            End If
        Catch ex As Exception

        End Try
        Return DescriptionLine
    End Function

    ''' <summary>
    ''' Looks up a replacement text for a value, keyed by group name, category and the current
    ''' value, and returns an empty string when no row matches.
    ''' </summary>
    Private Function GenerateDescription_GetOverrideValue(ByVal GroupName As String, ByVal categorieName As String, ByVal ActualValue As String) As String
        Dim SqlStmt As String
        Dim ResultDS As DataTable = Nothing
        Dim newValue As String
        newValue = ""
        ' Single quotes in each key are doubled so that they stay inside the SQL string literals.
        SqlStmt = "Select attrvalue from attributes where groupid = 13 and attr1 = '" & GroupName.Replace("'", "''") & "' and attr2 = '" & categorieName.Replace("'", "''") & "' and attr3 = '" & ActualValue.Replace("'", "''") & "'"
        FillAttributeDataset(sqlstmt, resultds)
        ' If several rows match, each one overwrites newValue, so the value in the last row
        ' returned wins.
        If resultds IsNot Nothing Then
            For Each dr As DataRow In resultds.Rows
                newValue = dr(0).ToString
            Next
        End If
        Return newValue

    End Function

    ''' <summary>
    ''' Rewrites a question's display name and answer text in place (both are ByRef), using rules
    ''' stored in attribute group 14 for the given question group. Callers treat an answer blanked
    ''' here as "leave this question out".
    ''' </summary>
    Private Sub GenerateDescription_QuestionFormatter(ByVal QuestionGroup As String, ByVal questionBackendName As String, ByRef questionDisplayName As String, ByRef answerStringValue As String, ByVal AnswerBackEndName As String)
        ' Backend names beginning with "$" skip the database lookup entirely and blank both the
        ' name and the answer.
        If Not questionBackendName.StartsWith("$") Then
            Dim SqlStmt As String
            Dim ResultDS As DataTable = Nothing

            'Get the formatter which is used to modify the question/answer
            SqlStmt = " Select attr1, attr2, attr3, attrvalue,flddesc from attributes where groupid = 14 and attr1 = '" & If(QuestionGroup, "").Replace("'", "''") & "'"
            ' If the fill leaves ResultDS as Nothing, both ByRef values keep whatever the caller
            ' passed in.
            FillAttributeDataset(SqlStmt, ResultDS)
            If ResultDS IsNot Nothing Then
                ' Rows are applied in the order they are returned, so when several rules hit the
                ' same question, the last one decides. The column after the group name picks the
                ' kind of rule, and the column after that holds the key it matches.
                For Each dr As DataRow In ResultDS.Rows
                    If dr(1).ToString = "DisplayFormat" Then
                        If questionBackendName = dr(2).ToString Then
                            Dim formatString As String = dr(3).ToString
                            ' "Answer Only" hides the name, "Name and Answer" leaves both as they
                            ' are, and "!" hides both. Any other format string changes nothing.
                            If formatString = "Answer Only" Then
                                questionDisplayName = ""
                            ElseIf formatString = "Name and Answer" Then
                            ElseIf formatString = "!" Then
                                questionDisplayName = ""
                                answerStringValue = ""
                            End If
                        End If
                    ElseIf dr(1).ToString = "QuestionAnswerName" Then
                        ' This rule is keyed only on the answer backend name, so it applies to
                        ' every question in the group whose chosen answer has that name. A value
                        ' of "!" blanks the answer; anything else replaces it.
                        If dr(2).ToString = AnswerBackEndName Then
                            If dr(3).ToString = "!" Then
                                answerStringValue = ""
                            Else
                                answerStringValue = dr(3).ToString
                            End If
                        End If
                    ElseIf dr(1).ToString = "QuestionName" Then
                        ' Replaces the display name with the stored text when the row's key equals
                        ' the question backend name; the comparison is case-sensitive.
                        If questionBackendName = dr(2).ToString Then
                            questionDisplayName = dr(3).ToString
                        End If
                    End If
                Next
            End If

        Else
            questionDisplayName = ""
            answerStringValue = ""
        End If

    End Sub


    ''' <summary>
    ''' Returns the visible, answered frame questions as a comma-separated list of answers, for
    ''' example "Pine, Primed". Returns an empty string when the frame group is missing or nothing
    ''' remains after formatting.
    ''' </summary>
    Private Function GenerateDescription_Frame(ByVal oW As Window) As String

        Dim lnstring As String = ""
        Dim myquestion As Question

        If oW.QuestionGroups(qgFRAME) IsNot Nothing Then
            For Each myquestion In oW.QuestionGroups(qgFRAME).Questions
                If myquestion IsNot Nothing Then
                    If myquestion.Visible = True Then
                        If myquestion.CurrentAnswer IsNot Nothing Then
                            Dim backendName, AnswerString, questionDisplayName As String
                            backendName = ""
                            backendName = myquestion.CurrentAnswer.BackendName.ToUpper
                            AnswerString = myquestion.CurrentAnswer.StringValue
                            questionDisplayName = myquestion.DisplayName
                            ' The answer backend name is upper-cased first, so "Unanswered" in any
                            ' letter case is skipped.
                            Select Case backendName
                                Case "UNANSWERED"
                                Case Else
                                    ' Runs before the empty-answer test, so a formatter rule that
                                    ' blanks the answer removes the question from the list.
                                    GenerateDescription_QuestionFormatter(qgFRAME, myquestion.BackendName, questionDisplayName, AnswerString, myquestion.CurrentAnswer.BackendName)
                                    If AnswerString <> "" Then
                                        If lnstring.Length > 0 Then
                                            lnstring += ", "
                                        End If

                                        ' Translation happens after formatting, so the French
                                        ' helper receives the text the formatter produced rather
                                        ' than the raw answer.
                                        If TranslateTo = DescriptionLanguage.French Then
                                            lnstring += TranslateValuetoFrench_Answer(AnswerString)
                                        Else
                                            lnstring += AnswerString
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                End If
            Next
        End If


        Return lnstring
    End Function

    ''' <summary>
    ''' Turns a number into whole part plus reduced fraction. The sign is dropped, and the value is
    ''' rounded to `precision` decimal places, not to a fraction denominator. Example: 2.375 gives
    ''' fraction part 0.375, which scales to 375/1000, and the common divisor 125 reduces it to "2
    ''' 3/8".
    ''' </summary>
    Private Function dec2frac(dec As Single, precision As Integer) As String
        '
        ' dec = decimal number that you want to convert
        ' precision = the smallest fraction that can be shown.
        '     For '1/16' the precision is 16.  '6/32' precision is 32, etc.
        '
        ' Sub also removes reduces fraction to lowest terms
        '
        dec = Math.Abs(dec) 'makes sure number is a positive number

        Dim iDecNumLength As Integer = 0
        dec2frac = ""
        dec = Math.Round(dec, precision)
        Dim nInt As Single = Math.Floor(dec)
        Dim nfracDec As Decimal = CDec(dec) - CDec(nInt)

        ' Whole numbers return without a fraction, for example 3.0 gives "3", and 0 gives "0".
        ' Callers that apply Val to the result use this to detect zero.
        If nfracDec = 0 Then Return nInt.ToString

        ' Multiplies by 10 until the fraction is an integer, counting the decimal places: 0.375
        ' needs three steps, ending at 375.
        Do Until nfracDec Mod 1 = 0
            nfracDec = nfracDec * 10
            iDecNumLength += 1
        Loop

        ' find GCM (Greatest Common Multiple)
        ' GCM will be your numerator and denominator to reduce the fraction
        ' Worst case scenario, the GCM will be 1
        Dim numerator As Double = nfracDec
        ' The denominator is 10 to the power of the digit count, for example 1000 for three
        ' digits.
        Dim denominator As Double = Math.Pow(10, iDecNumLength)
        Dim gcm As Double = 0
        ' Keeps the largest i that divides both numerator and denominator, which gives their
        ' greatest common divisor. At i = 0, Double Mod returns NaN, so that step never matches.
        For i As Integer = 0 To denominator
            If numerator Mod i = 0 And denominator Mod i = 0 Then
                gcm = i
            End If
        Next

        ' Because at least one decimal digit exists here, the denominator is at least 10 and i = 1
        ' always matches; this return is only a guard.
        If gcm = 0 Then Return ""
        numerator = numerator / gcm
        denominator = denominator / gcm

        ' Values below 1 print as just "n/d", for example 0.75 gives "3/4".
        If nInt = 0 Then
            dec2frac = numerator.ToString & "/" & denominator.ToString
        Else
            dec2frac = nInt.ToString & " " & numerator.ToString & "/" & denominator.ToString
        End If
        Return dec2frac
    End Function

    ''' <summary>
    ''' Builds the full frame text in the form "jamb depth x frame thickness, custom extensions,
    ''' answer list, brickmould/horn details". Values needed for that layout are collected into the
    ''' locals below while the frame questions are walked, then combined after the loop.
    ''' </summary>
    Private Function GenerateDescription_Frame2(ByVal oW As Window) As String

        Dim lnstring As String = ""
        Dim myquestion As Question

        Dim hornLength As String = ""
        Dim strJambDepth As String = ""
        Dim strBricksize As String = ""
        Dim strBrickInstall As String = ""
        Dim strFrameThkns As String = ""
        Dim strBrickOrNail As String = ""
        Dim strWxH As String = ""
        Dim strBrickDepth As String = ""
        Dim strPrepped As String = ""
        Dim strIntExtSize As String = ""
        Dim strHorn As String = ""
        Dim strCustomJambDepth As String = ""
        Dim strCustomIJED As String = ""
        Dim strCustomEJED As String = ""
        Dim strIJED As String = ""
        Dim strEJED As String = ""
        Dim dCustomJambDepth As Single = 0
        Dim dCustomIJED As Single = 0
        Dim dCustomEJED As Single = 0
        Dim dJambDepth As Single = 0
        Dim dSillDepth As Single = 0
        Dim strCustomRBD As String = ""
        Dim bSillExtendedToSitBrickmould As Boolean = False

        ' The first block of tests only captures raw values by backend name, whether or not the
        ' question has an answer. The answer-driven text building follows it for the same
        ' question.
        If oW.QuestionGroups(qgFRAME) IsNot Nothing Then
            For Each myquestion In oW.QuestionGroups(qgFRAME).Questions
                If myquestion IsNot Nothing Then
                    If myquestion.Visible = True Then
                        If myquestion.BackendName = "Custom Jamb Overall Width" Then
                            strCustomJambDepth = myquestion.CurrentFloatValue.ToString
                            dCustomJambDepth = myquestion.CurrentFloatValue
                        ElseIf myquestion.BackendName = "Custom Exterior Jamb Extension Depth" Then
                            strCustomEJED = myquestion.CurrentFloatValue.ToString
                            dCustomEJED = myquestion.CurrentFloatValue
                        ElseIf myquestion.BackendName = "Custom Interior Jamb Extension Width" Then
                            strCustomIJED = myquestion.CurrentFloatValue.ToString
                            dCustomIJED = myquestion.CurrentFloatValue
                        ElseIf myquestion.BackendName = "Brickmould Width (tip to tip)" Then
                            strWxH = myquestion.CurrentFloatValue.ToString
                        ElseIf myquestion.BackendName = "Brickmould Height (tip to tip)" Then
                            strBrickDepth = myquestion.CurrentFloatValue.ToString
                        ElseIf myquestion.BackendName = "Sill Depth" Then
                            dSillDepth = myquestion.CurrentFloatValue
                        ElseIf myquestion.BackendName = "Sill Extended to sit brickmould" AndAlso myquestion.CurrentAnswer IsNot Nothing AndAlso myquestion.CurrentAnswer.BackendName = "Sill extended to sit brickmould" Then
                            ' Since this is the value to calculate the distance between the bottom of the frame and the bottom of the brickmould, we need to retain it during revision during generation
                            bSillExtendedToSitBrickmould = True
                        End If
                        ' isEndWithComma is reset to False for every question, so setting it only
                        ' affects the comma test later within that same question.
                        If myquestion.CurrentAnswer IsNot Nothing Then
                            Dim backendName, AnswerString, questionDisplayName As String
                            Dim GroupQuestionBackendName As String
                            Dim isEndWithComma As Boolean
                            backendName = ""
                            backendName = myquestion.CurrentAnswer.BackendName.ToUpper
                            AnswerString = myquestion.CurrentAnswer.StringValue
                            questionDisplayName = myquestion.DisplayName
                            isEndWithComma = False
                            Select Case backendName
                                Case "UNANSWERED"
                                Case Else
                                    ' The two custom branches and "Sill Horn Length" bypass the
                                    ' formatter and write their own text. Every other question
                                    ' goes through the formatter and the rules under Case Else.
                                    GroupQuestionBackendName = myquestion.BackendName
                                    Select Case GroupQuestionBackendName
                                        Case "Custom Exterior Jamb Extension Width"
                                            If TranslateTo = DescriptionLanguage.French Then
                                                AnswerString = TranslateValuetoFrench_Answer(AnswerString)
                                            End If
                                            strEJED = AnswerString
                                        Case "Custom Interior Jamb Extension Width"
                                            If TranslateTo = DescriptionLanguage.French Then
                                                AnswerString = TranslateValuetoFrench_Answer(AnswerString)
                                            End If
                                            strIJED = AnswerString
                                        ' Only the literal untranslated answer "Custom" produces
                                        ' text here. Any other extension length answer adds
                                        ' nothing to the description.
                                        Case "Sill Extension Length"
                                            If AnswerString = "Custom" Then
                                                If lnstring.Length > 0 And Not isEndWithComma Then
                                                    lnstring += ", "
                                                End If
                                                Dim sillExtensionLength As String = ""
                                                Try
                                                    ' If the custom length question is missing, the
                                                    ' lookup fails, the length stays empty and the text
                                                    ' ends in "= \"" with no number.
                                                    sillExtensionLength = oW.QuestionGroups(qgFRAME).Questions("Custom Sill Extension Length").CurrentFloatValue
                                                Catch ex As Exception

                                                End Try

                                                If TranslateTo = DescriptionLanguage.French Then
                                                    lnstring = lnstring & TranslateValuetoFrench_Question(questionDisplayName) & " sur mesure = " & sillExtensionLength & """"
                                                Else
                                                    lnstring = lnstring & "Custom " & questionDisplayName & " = " & sillExtensionLength & """"
                                                End If
                                            End If
                                        Case "Sill Horn Length"
                                            ' A custom horn length is written only when its value
                                            ' is nonzero; a missing question gives an empty
                                            ' string, whose Val is 0, so nothing is added.
                                            If AnswerString = "Custom" Then
                                                Dim SillHornLength As String = ""
                                                Try
                                                    SillHornLength = oW.QuestionGroups(qgFRAME).Questions("Sill w/Horn Length (tip to tip)").CurrentFloatValue
                                                Catch ex As Exception

                                                End Try
                                                If Val(SillHornLength) <> 0 Then
                                                    If lnstring.Length > 0 And Not isEndWithComma Then
                                                        lnstring += ", "
                                                    End If
                                                    If TranslateTo = DescriptionLanguage.French Then
                                                        lnstring = lnstring & TranslateValuetoFrench_Question(questionDisplayName) & " sur mesure = " & SillHornLength & """"
                                                    Else
                                                        lnstring = lnstring & "Custom " & questionDisplayName & " = " & SillHornLength & """"
                                                    End If
                                                End If
                                            End If
                                        Case Else
                                            ' The answer is formatted, and then translated if
                                            ' needed, before the suffixes below are added, so a
                                            ' blanked answer skips both Select blocks.
                                            GenerateDescription_QuestionFormatter(qgFRAME, myquestion.BackendName, questionDisplayName, AnswerString, myquestion.CurrentAnswer.BackendName)
                                            If AnswerString <> "" Then

                                                If TranslateTo = DescriptionLanguage.French Then
                                                    AnswerString = TranslateValuetoFrench_Answer(AnswerString)
                                                End If
                                                ' Sill Finish sets the no-comma flag and then goes
                                                ' to the default branch. It is therefore appended
                                                ' straight after the previous text with a trailing
                                                ' space, while Sill Depth and Sill Type get a
                                                ' leading comma followed by their suffix.
                                                Select Case GroupQuestionBackendName
                                                    Case "Sill Finish"
                                                        isEndWithComma = True
                                                        AnswerString += " "
                                                    Case "Sill Depth"
                                                        AnswerString += " "
                                                    Case "Sill Type"
                                                        AnswerString += " - "
                                                End Select
                                                ' Most of the named cases store their text in locals
                                                ' that are used after the loop rather than appending
                                                ' it to lnstring; only the default branch and the
                                                ' weather strip color write to lnstring directly.
                                                Select Case GroupQuestionBackendName
                                                    Case "Frame Thickness"
                                                        strFrameThkns = AnswerString
                                                    Case qFRAMEJambDepth
                                                        strJambDepth = AnswerString
                                                        dJambDepth = myquestion.CurrentAnswer.FloatValue
                                                    Case "Brickmould or Nail Fin"
                                                        strBrickOrNail = AnswerString
                                                        isEndWithComma = True
                                                    ' Strips the word "Brickmould", in the current
                                                    ' language, and "Moustiquaire " from the answer,
                                                    ' leaving only the installation wording.
                                                    Case "Brickmould Installation"
                                                        If TranslateTo = DescriptionLanguage.French Then
                                                            strBrickInstall = AnswerString.Replace("Moulure à brique", "")
                                                        Else
                                                            strBrickInstall = AnswerString.Replace("Brickmould", "")
                                                        End If
                                                        strBrickInstall = strBrickInstall.Replace("Moustiquaire ", "")
                                                        isEndWithComma = True
                                                    ' Appends to strBrickInstall, so the installation
                                                    ' question must come earlier in the group. If it
                                                    ' comes later, its assignment overwrites this
                                                    ' phrase.
                                                    Case "Prep Brickmould for Storm Door"
                                                        If myquestion.CurrentAnswer.BackendName.ToUpper = "YES" Then
                                                            If TranslateTo = DescriptionLanguage.French Then
                                                                strBrickInstall &= " et préparé pour une contre porte"
                                                            Else
                                                                strBrickInstall &= " and prepared for a storm door"
                                                            End If
                                                        End If
                                                    Case "Brickmould Size"
                                                        strBricksize = AnswerString
                                                        isEndWithComma = True
                                                    ' The English text uses the answer's display name
                                                    ' with " (horn)" removed, while the French text
                                                    ' translates the formatted answer.
                                                    Case "Sill Extended to sit brickmould"
                                                        If TranslateTo = DescriptionLanguage.French Then
                                                            strPrepped = ", " & TranslateValuetoFrench_Answer(AnswerString)
                                                        Else
                                                            strPrepped = ", " & myquestion.CurrentAnswer.DisplayName.Replace(" (horn)", "")
                                                        End If
                                                        isEndWithComma = False
                                                    ' The color is joined with " - " instead of a comma,
                                                    ' attaching it to the preceding item.
                                                    Case qFRAMEWeatherStripColor
                                                        lnstring &= " - " & AnswerString
                                                        isEndWithComma = True
                                                    Case Else
                                                        If lnstring.Length > 0 And Not isEndWithComma Then
                                                            lnstring += ", "
                                                        End If

                                                        lnstring &= AnswerString
                                                End Select
                                            End If
                                    End Select

                            End Select
                        End If
                    End If
                End If
            Next
        End If

        ' An out-swing unit, meaning any swing answer whose backend name contains "OUT" in any
        ' case, swaps the interior and exterior labels below. Any lookup failure leaves the unit
        ' treated as in-swing.
        Dim bOut As Boolean = False
        Try
            Dim qg As QuestionGroup = oW.QuestionGroups(qgUNITTYPE)
            If qg IsNot Nothing Then
                Dim q As Question = qg.Questions("Swing Orientation")
                If q IsNot Nothing AndAlso q.CurrentAnswerBackendName IsNot Nothing AndAlso q.CurrentAnswerBackendName.ToUpper.Contains("OUT") Then
                    bOut = True
                End If
            End If
        Catch ex As Exception
        End Try

        ' A visible custom jamb width replaces the chosen jamb depth text with its fraction plus
        ' an inch mark; for example, 6.5 becomes "6 1/2\"".
        If strCustomJambDepth <> "" Then
            strJambDepth = dec2frac(dCustomJambDepth, 6) & """"
        End If

        ' Adds the tip-to-tip width and height after the size answer, producing ", size W x H".
        If strBricksize <> "" Then
            strBricksize = strBricksize & " " & strWxH & " x " & strBrickDepth
            strBricksize = ", " & strBricksize
        End If

        ' Empty parts leave runs of spaces. A single pass replaces double spaces, and text made
        ' only of spaces is dropped so that no bare ", " is emitted.
        strHorn = strBrickOrNail & " " & strBrickInstall & " " & strPrepped & "" & strBricksize
        strHorn = strHorn.Replace("  ", " ")
        If strHorn.Replace(" ", "").Length = 0 Then
            strHorn = ""
        Else
            strHorn = ", " & strHorn
        End If


        ' Frame thickness is added to the jamb depth only when its answer has visible characters.
        If strFrameThkns.Replace(" ", "") <> "" Then
            strIntExtSize = strJambDepth & " x " & strFrameThkns
        Else
            strIntExtSize = strJambDepth
        End If

        ' Build frame thickness
        Dim hasIDepth As Boolean = False
        ' hasIDepth records that either custom extension question was visible. hasEDepth records
        ' that at least one of them was positive and has already been written with a label.
        Dim hasEDepth As Boolean = False

        If strCustomIJED <> "" Then
            hasIDepth = True
            If dCustomIJED > 0 Then
                hasEDepth = True
                strIntExtSize += ", "

                ' For in-swing units the interior custom value is labelled interior; for out-swing
                ' units it is labelled exterior.
                If Not bOut Then
                    If TranslateTo = DescriptionLanguage.French Then
                        strIntExtSize += "Extension de cadre intérieure = "
                    Else
                        strIntExtSize += "Interior frame extension width = "
                    End If
                Else
                    If TranslateTo = DescriptionLanguage.French Then
                        strIntExtSize += "Extension de cadre extérieur = "
                    Else
                        strIntExtSize += "Exterior frame extension width = "
                    End If
                End If
                strIntExtSize = strIntExtSize & dec2frac(dCustomIJED, 6) & """"
            End If
        End If
        ' Mirrors the interior block with the labels reversed, so an out-swing unit reports this
        ' value as the interior extension.
        If strCustomEJED <> "" Then
            hasIDepth = True
            If dCustomEJED > 0 Then
                hasEDepth = True
                strIntExtSize += ", "
                If Not bOut Then
                    If TranslateTo = DescriptionLanguage.French Then
                        strIntExtSize += "Extension de cadre extérieur = "
                    Else
                        strIntExtSize += "Exterior frame extension width = "
                    End If
                Else
                    If TranslateTo = DescriptionLanguage.French Then
                        strIntExtSize += "Extension de cadre intérieur = "
                    Else
                        strIntExtSize += "Interior frame extension width = "
                    End If
                End If
                strIntExtSize = strIntExtSize & dec2frac(dCustomEJED, 6) & """"
            End If
        End If

        ' When custom extension questions were shown but both values were zero or less, the answer
        ' text of the interior question is used, or failing that the exterior one.
        If hasIDepth AndAlso Not hasEDepth Then
            If strIJED <> "" Then
                strIntExtSize += ", " & strIJED
            ElseIf strEJED <> "" Then
                strIntExtSize += ", " & strEJED
            End If
        End If

        ' Example: a sill depth of 7.25 and a jamb of 6.5 give ", Horn length = 3/4". A negative
        ' difference is reported by its size, because dec2frac drops the sign.
        If bSillExtendedToSitBrickmould AndAlso dSillDepth > 0 Then
            ' In this case, we compute the distance from the top of the sill to the bottom of the brickmould.
            ' We can either use the raw custom value of the jamb depth, or, if it is provided as a fraction, compute the decimal value of this fraction.
            Dim distanceTopOfSillToBottomOfBrickmould As String = ""
            If dCustomJambDepth > 0 Then
                distanceTopOfSillToBottomOfBrickmould = dec2frac(dSillDepth - dCustomJambDepth, 6)
            Else
                distanceTopOfSillToBottomOfBrickmould = dec2frac(dSillDepth - dJambDepth, 6)
            End If
            ' dec2frac returns "0" for a zero difference, whose Val is 0, so no horn length is
            ' written when the sill and the jamb match.
            If Val(distanceTopOfSillToBottomOfBrickmould) <> 0 Then
                If TranslateTo = DescriptionLanguage.French Then
                    strHorn = strHorn & ", Longueur de l'extension = " & distanceTopOfSillToBottomOfBrickmould
                Else
                    strHorn = strHorn & ", Horn length = " & distanceTopOfSillToBottomOfBrickmould
                End If
            End If
        End If

        ' The size part always comes first, followed by ", " even when lnstring is empty, and then
        ' the brickmould/horn text, which already carries its own leading comma.
        lnstring = strIntExtSize & ", " & lnstring & strHorn

        Return lnstring
    End Function

End Class
