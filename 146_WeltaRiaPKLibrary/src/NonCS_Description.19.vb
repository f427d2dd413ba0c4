Imports WeltaRia.VSAPKLibrary

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region "***** CONSTANTS *****"
#End Region

#Region "Question Group Sub Description Formatting"
    ''' <summary>
    ''' Formats the displayed answer in the Sub Description.
    ''' </summary>
    ''' <param name="oQ">The displayed question.</param>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="oTableKey">The key into the lookup table (either a desc group object or an object ID).</param>
    ''' <param name="DescriptionClass">The desc object (if the table key is not a desc group object).</param>
    ''' <param name="oG">Optional.  The question group object being processed.</param>
    ''' <returns>String.  The display line along with the answer (if the question is being displayed).</returns>
    ''' <remarks>Called from OverrideDescQuesAnswerDisplay</remarks>
    Public Overridable Function Desc_Question_AnswerDisplay(ByVal oQ As Question, ByVal SourceCommon As VSACommon,
                                                            ByVal oTableKey As Object, ByVal DescriptionClass As clsDescription,
                                                            Optional ByVal oG As QuestionGroup = Nothing) As String

        ' Builds one sub description line for a question: picks the raw answer and its display
        ' text, then applies the configured overrides. Returns Nothing when the line is to be left
        ' out.
        Dim strBack As String = Nothing
        Dim StandardAnswer As String
        Dim ConfiguredDisplayFormat, ConfiguredAnswerDisplay, ConfiguredName As String
        Dim QuestionBackEndName As String
        QuestionBackEndName = Nothing
        StandardAnswer = Nothing

        Dim Standard_AnswerDisplay As String = Nothing
        QuestionBackEndName = oQ.BackendName
        ' Question types not listed here, and a Formula without a current answer, leave both the
        ' answer and its display as Nothing. For drop-downs the backend name is the lookup key,
        ' and StringValue is shown in preference to DisplayName. With no answer selected, the
        ' float value is used for both.
        Select Case oQ.QuestionType
            Case QuestionTypes.FreeNumeric
                StandardAnswer = oQ.CurrentFloatValue.ToString
                Standard_AnswerDisplay = oQ.CurrentFloatValue.ToString
            Case QuestionTypes.DropDown
                If oQ.CurrentAnswer IsNot Nothing Then
                    If Len(oQ.CurrentAnswer.StringValue) > 0 Then
                        StandardAnswer = oQ.CurrentAnswerBackendName
                        Standard_AnswerDisplay = oQ.CurrentAnswer.StringValue
                    Else
                        StandardAnswer = oQ.CurrentAnswerBackendName
                        Standard_AnswerDisplay = oQ.CurrentAnswer.DisplayName
                    End If
                Else
                    StandardAnswer = oQ.CurrentFloatValue.ToString
                    Standard_AnswerDisplay = oQ.CurrentFloatValue.ToString
                End If
            Case QuestionTypes.IDDropDown
                StandardAnswer = oQ.CurrentStringValue
                Standard_AnswerDisplay = oQ.CurrentStringValue
            Case QuestionTypes.Formula
                If oQ.CurrentAnswer IsNot Nothing Then
                    StandardAnswer = oQ.CurrentAnswerBackendName
                    Standard_AnswerDisplay = oQ.CurrentStringValue
                End If
        End Select

#Region "Overrides"

        'Should we allow the developer to override the question answer display
        'and give them the group description object?

        Dim blnIsDescGroup As Boolean = If(TypeOf oTableKey Is clsDescriptionGroup AndAlso DescriptionClass Is Nothing, True, False)

        ' The group path is taken only when the key is a description group and no description
        ' object is given. In every other case lookups use oTableKey.ToString() with
        ' DescriptionClass, so oTableKey must not be Nothing.
        Dim DescGroup As clsDescriptionGroup = Nothing
        If blnIsDescGroup Then
            DescGroup = DirectCast(oTableKey, clsDescriptionGroup)
        End If

        ConfiguredDisplayFormat = "Name and Answer"
        If blnIsDescGroup Then
            ConfiguredDisplayFormat = Desc_OverrideValues("DisplayFormat", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
        Else
            ConfiguredDisplayFormat = Desc_OverrideValues("DisplayFormat", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
        End If
        ConfiguredAnswerDisplay = Nothing
        ConfiguredName = Nothing
        If blnIsDescGroup Then
            ' The lookup key joins backend name and answer with a colon, e.g. "Width:36". When the
            ' answer is Nothing the key is the backend name followed by a bare colon.
            ConfiguredAnswerDisplay = Desc_OverrideValues("QuestionAnswerDisplay", QuestionBackEndName & ":" & StandardAnswer,
                                                          DescGroup, SourceCommon, Nothing)
        Else
            ConfiguredAnswerDisplay = Desc_OverrideValues("QuestionAnswerDisplay", QuestionBackEndName & ":" & StandardAnswer,
                                                          oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
        End If
        ' A non-empty whole-line override for this question and answer replaces everything below.
        ' The display format, name and answer overrides, prefix, suffix and the blank-answer rule
        ' are all skipped. Only the "!" check still applies.
        If Len(ConfiguredAnswerDisplay) = 0 Then
            Select Case UCase(ConfiguredDisplayFormat)
                Case DISPLAY_FORMAT_KEY_AND_VALUE
                    If blnIsDescGroup Then
                        ConfiguredName = Desc_OverrideValues("QuestionName", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
                    Else
                        ConfiguredName = Desc_OverrideValues("QuestionName", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                    End If
                    ' Getting the backend name back from the lookup means no rename is configured,
                    ' so the question's DisplayName is shown. Any other result, including empty
                    ' text, replaces the name.
                    If QuestionBackEndName = ConfiguredName Then
                        ConfiguredAnswerDisplay = oQ.DisplayName
                    Else
                        ConfiguredAnswerDisplay = ConfiguredName
                    End If

                    ConfiguredAnswerDisplay += KEY_VALUE_DELIMITER
                    If blnIsDescGroup Then
                        ConfiguredName = Desc_OverrideValues("QuestionAnswerName", StandardAnswer, DescGroup, SourceCommon, Nothing)
                    Else
                        ConfiguredName = Desc_OverrideValues("QuestionAnswerName", StandardAnswer, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                    End If
                    ' VB string equality treats Nothing and "" as equal, so a blank answer with an
                    ' empty lookup result still takes the standard display branch. For example, 36
                    ' with no rename gives "Width = 36".
                    If StandardAnswer = ConfiguredName Then
                        ConfiguredAnswerDisplay += Standard_AnswerDisplay
                    Else
                        ConfiguredAnswerDisplay += ConfiguredName
                    End If
                Case DISPLAY_FORMAT_KEY_ONLY
                    If blnIsDescGroup Then
                        ConfiguredName = Desc_OverrideValues("QuestionName", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
                    Else
                        ConfiguredName = Desc_OverrideValues("QuestionName", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                    End If
                    If QuestionBackEndName = ConfiguredName Then
                        ConfiguredAnswerDisplay = oQ.DisplayName
                    Else
                        ConfiguredAnswerDisplay = ConfiguredName
                    End If
                Case DISPLAY_FORMAT_VALUE_ONLY
                    If blnIsDescGroup Then
                        ConfiguredName = Desc_OverrideValues("QuestionAnswerName", StandardAnswer, DescGroup, SourceCommon, Nothing)
                    Else
                        ConfiguredName = Desc_OverrideValues("QuestionAnswerName", StandardAnswer, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                    End If
                    If StandardAnswer = ConfiguredName Then
                        ConfiguredAnswerDisplay = Standard_AnswerDisplay
                    Else
                        ConfiguredAnswerDisplay = ConfiguredName
                    End If
            End Select
            Dim ConfiguredAnswerPrefix As String
            ConfiguredAnswerPrefix = Nothing
            If blnIsDescGroup Then
                ConfiguredAnswerPrefix = Desc_OverrideValues("QuestionPrefix", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
            Else
                ConfiguredAnswerPrefix = Desc_OverrideValues("QuestionPrefix", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
            End If
            ' A prefix set for the question wins. The answer-specific prefix keyed by
            ' "backend:answer" is consulted only when the question has none. The suffix below
            ' follows the same rule.
            If Len(ConfiguredAnswerPrefix) <= 0 Then
                If blnIsDescGroup Then
                    ConfiguredAnswerPrefix = Desc_OverrideValues("QuestionAnswerPrefix", QuestionBackEndName & ":" & StandardAnswer, DescGroup, SourceCommon, Nothing)
                Else
                    ConfiguredAnswerPrefix = Desc_OverrideValues("QuestionAnswerPrefix", QuestionBackEndName & ":" & StandardAnswer,
                                                                 oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                End If
            End If
            Dim ConfiguredAnswerSuffix As String
            ConfiguredAnswerSuffix = Nothing
            If blnIsDescGroup Then
                ConfiguredAnswerSuffix = Desc_OverrideValues("QuestionSuffix", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
            Else
                ConfiguredAnswerSuffix = Desc_OverrideValues("QuestionSuffix", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
            End If
            If Len(ConfiguredAnswerSuffix) <= 0 Then
                If blnIsDescGroup Then
                    ConfiguredAnswerSuffix = Desc_OverrideValues("QuestionAnswerSuffix", QuestionBackEndName & ":" & StandardAnswer, DescGroup, SourceCommon, Nothing)
                Else
                    ConfiguredAnswerSuffix = Desc_OverrideValues("QuestionAnswerSuffix", QuestionBackEndName & ":" & StandardAnswer,
                                                                 oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                End If
            End If

            ' Prefix and suffix are joined with one space, so "Left" and "Width = 36" give "Left
            ' Width = 36". With an unrecognised display format the display is empty, and only
            ' "Left " remains.
            If Len(ConfiguredAnswerPrefix) > 0 Then
                ConfiguredAnswerDisplay = ConfiguredAnswerPrefix & " " & ConfiguredAnswerDisplay
            End If
            If Len(ConfiguredAnswerSuffix) > 0 Then
                ConfiguredAnswerDisplay = ConfiguredAnswerDisplay & " " & ConfiguredAnswerSuffix
            End If

            'Added the ability to ignore the display line if the answer is blank AND blank answers aren't allowed
            Dim IgnoreBlankAnswers As String = ""
            If blnIsDescGroup Then
                IgnoreBlankAnswers = Desc_OverrideValues("IgnoreBlankAnswers", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
            Else
                IgnoreBlankAnswers = Desc_OverrideValues("IgnoreBlankAnswers", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
            End If
            ' Any non-empty IgnoreBlankAnswers value turns the rule on, whatever its text, so
            ' "False" also hides the line. A blank answer is Nothing or "". The prefix and suffix
            ' added above are discarded with the line.
            If Len(StandardAnswer) = 0 AndAlso Len(IgnoreBlankAnswers) > 0 Then
                ConfiguredAnswerDisplay = Nothing
            End If
        End If

        'If the overriding function injected an exclamation point into the sub description,
        '...ignore this line
        If InStr(ConfiguredAnswerDisplay, "!") > 0 Then
            ' A "!" anywhere in the finished line drops it, whether it came from an override or
            ' from the answer text itself. Nothing is then returned, and callers must accept that.
            ConfiguredAnswerDisplay = Nothing
        End If
        strBack = ConfiguredAnswerDisplay

#End Region

        Return strBack
    End Function

    ''' <summary>
    ''' Formats the displayed answer in the Sub Description.
    ''' </summary>
    ''' <param name="oQ">The displayed question.</param>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="DescGroup">The Description Group Class object.</param>
    ''' <param name="oG">Optional.  The question group object being processed.</param>
    ''' <returns>String.  The display line along with the answer (if the question is being displayed).</returns>
    ''' <remarks>Called from Desc_QuestionGroup_LineDisplay</remarks>
    Public Overridable Function Desc_Question_AnswerDisplay(ByVal oQ As Question, ByVal SourceCommon As VSACommon,
                                                            ByVal DescGroup As clsDescriptionGroup,
                                                            Optional ByVal oG As QuestionGroup = Nothing) As String

        ' Passing Nothing as the description object forces the description-group lookups.
        Return Desc_Question_AnswerDisplay(oQ, SourceCommon, DescGroup, Nothing, oG)
    End Function

    ''' <summary>
    ''' Formats the displayed answer in the Sub Description.
    ''' </summary>
    ''' <param name="oD">The displayed dimension.</param>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="oTableKey">The key into the lookup table (either a desc group object or an object ID).</param>
    ''' <param name="DescriptionClass">The desc object (if the table key is not a desc group object).</param>
    ''' <returns>String.  The display line along with the answer (if the dimension is being displayed).</returns>
    ''' <remarks>Called from OverrideDescDimAnswerDisplay</remarks>
    Public Overridable Function Desc_Dimension_AnswerDisplay(ByVal oD As Dimension, ByVal SourceCommon As VSACommon,
                                                             ByVal oTableKey As Object, ByVal DescriptionClass As clsDescription) As String

        ' Builds one sub description line for a dimension. Unlike questions, there is no prefix,
        ' suffix or blank-answer handling. The whole-line override is read only in the
        ' name-and-answer format.
        Dim strBack As String = Nothing
        Dim StandardAnswer As String
        Dim ConfiguredDisplayFormat, ConfiguredAnswerDisplay As String
        Dim Standard_AnswerDisplay As String = Nothing
        Dim QuestionBackEndName As String
        QuestionBackEndName = Nothing
        StandardAnswer = Nothing

        QuestionBackEndName = oD.BackendName
        ' Only three types are handled here; IDDropDown and any other type leave the answer as
        ' Nothing. Formula answers show DisplayName, not the string value used for questions.
        Select Case oD.QuestionType
            Case QuestionTypes.FreeNumeric
                StandardAnswer = oD.Value.ToString
                Standard_AnswerDisplay = oD.Value.ToString
            Case QuestionTypes.DropDown
                If oD.CurrentAnswer IsNot Nothing Then
                    If Len(oD.CurrentAnswer.StringValue) > 0 Then
                        StandardAnswer = oD.CurrentAnswer.BackendName
                        Standard_AnswerDisplay = oD.CurrentAnswer.StringValue
                    Else
                        StandardAnswer = oD.CurrentAnswer.BackendName
                        Standard_AnswerDisplay = oD.CurrentAnswer.DisplayName
                    End If
                Else
                    StandardAnswer = oD.Value.ToString
                    Standard_AnswerDisplay = oD.Value.ToString
                End If
            Case QuestionTypes.Formula
                If oD.CurrentAnswer IsNot Nothing Then
                    StandardAnswer = oD.CurrentAnswer.BackendName
                    Standard_AnswerDisplay = oD.CurrentAnswer.DisplayName
                End If
        End Select

#Region "Overrides"
        'Should we allow the developer to override the question answer display
        'and give them the group description object?
        Dim blnIsDescGroup As Boolean = If(TypeOf oTableKey Is clsDescriptionGroup AndAlso DescriptionClass Is Nothing, True, False)
        Dim DescGroup As clsDescriptionGroup = Nothing
        If blnIsDescGroup Then
            DescGroup = DirectCast(oTableKey, clsDescriptionGroup)
        End If


        ConfiguredDisplayFormat = "Name and Answer"
        If blnIsDescGroup Then
            ConfiguredDisplayFormat = Desc_OverrideValues("DisplayFormat", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
        Else
            ConfiguredDisplayFormat = Desc_OverrideValues("DisplayFormat", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
        End If

        ' By default decimals are reported and not rounded, so without settings the number is
        ' shown as produced by ToString.
        Dim ReportAsDecimal As Boolean = True
        If blnIsDescGroup Then
            ReportAsDecimal = Desc_OverrideSettings("ReportAsDecimal", ReportAsDecimal, DescGroup, SourceCommon)
        Else
            ReportAsDecimal = Desc_OverrideSettings("ReportAsDecimal", ReportAsDecimal, oTableKey.ToString(), DescriptionClass, SourceCommon)
        End If
        Dim bolRoundDimensions As Boolean = False
        If blnIsDescGroup Then
            bolRoundDimensions = Desc_OverrideSettings("RoundDimensions", bolRoundDimensions, DescGroup, SourceCommon)
        Else
            bolRoundDimensions = Desc_OverrideSettings("RoundDimensions", bolRoundDimensions, oTableKey.ToString(), DescriptionClass, SourceCommon)
        End If
        'Added the ability to round to the nearest fractional amount other than the default 1/64th
        Dim FractionTolerance As String = "1/64"
        If blnIsDescGroup Then
            FractionTolerance = Desc_OverrideValues("FractionTolerance", FractionTolerance, DescGroup, SourceCommon, Nothing)
        Else
            FractionTolerance = Desc_OverrideValues("FractionTolerance", FractionTolerance, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
        End If
        Dim FractionToleranceValue As Single = 0
        ' The tolerance is the decimal value of the configured fraction; the default 1/64 is
        ' 0.015625. If the setting does not convert to a number, the tolerance stays 0.
        If IsNumeric(ZALDETIA.CommonLibrary.GeneralMath.ConvertFractionToDecimal(FractionTolerance)) Then FractionToleranceValue = ZALDETIA.CommonLibrary.GeneralMath.ConvertFractionToDecimal(FractionTolerance)

        ConfiguredAnswerDisplay = Nothing
        Dim ConfiguredName2 As String = Nothing
        ' A format matching none of the three cases returns Nothing.
        Select Case UCase(ConfiguredDisplayFormat)
            Case DISPLAY_FORMAT_KEY_AND_VALUE
                If blnIsDescGroup Then
                    ConfiguredAnswerDisplay = Desc_OverrideValues("DimensionAnswerDisplay", QuestionBackEndName & ":" & StandardAnswer, DescGroup, SourceCommon, Nothing)
                Else
                    ConfiguredAnswerDisplay = Desc_OverrideValues("DimensionAnswerDisplay", QuestionBackEndName & ":" & StandardAnswer,
                                                                  oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                End If
                ' A non-empty whole-line override for this dimension and value is returned as it
                ' is, with no number formatting.
                If Len(ConfiguredAnswerDisplay) = 0 Then
                    If blnIsDescGroup Then
                        ConfiguredName2 = Desc_OverrideValues("DimensionName", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
                    Else
                        ConfiguredName2 = Desc_OverrideValues("DimensionName", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                    End If
                    If QuestionBackEndName = ConfiguredName2 Then
                        ConfiguredAnswerDisplay = oD.DisplayName
                    Else
                        ConfiguredAnswerDisplay = ConfiguredName2
                    End If

                    ConfiguredAnswerDisplay += KEY_VALUE_DELIMITER
                    If blnIsDescGroup Then
                        ConfiguredName2 = Desc_OverrideValues("DimensionAnswerName", StandardAnswer, DescGroup, SourceCommon, Nothing)
                    Else
                        ConfiguredName2 = Desc_OverrideValues("DimensionAnswerName", StandardAnswer, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                    End If
                    Dim ConvertedNumber As String = String.Empty
                    If StandardAnswer = ConfiguredName2 Then
                        ConvertedNumber = Standard_AnswerDisplay
                    Else
                        ConvertedNumber = ConfiguredName2
                    End If

                    ' If ReportAsDecimal is FALSE then the answer will be formatted as a fraction.  Otherwise, if bolRoundDimensions
                    ' is TRUE, the answer will be rounded based upon the FractionTolerance setting.
                    If IsNumeric(ConvertedNumber) AndAlso ConvertedNumber <> "NaN" Then
                        ' Only text that looks numeric is reformatted; a renamed answer that is
                        ' plain text passes through unchanged. The text is converted to Single,
                        ' which keeps about seven significant digits. RoundDimensions affects
                        ' decimal output only; fractional output always uses the tolerance.
                        If ReportAsDecimal Then
                            If bolRoundDimensions Then
                                ConvertedNumber = SharedLibrary.MathHelpers.Round(CType(ConvertedNumber, Single), FractionToleranceValue, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest).ToString
                            End If
                        Else
                            ConvertedNumber = ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(CType(ConvertedNumber, Single), FractionToleranceValue, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest)
                        End If
                    End If

                    ' The formatted number follows the delimiter, e.g. "Width = 36.5".
                    ConfiguredAnswerDisplay += ConvertedNumber
                End If
            Case DISPLAY_FORMAT_KEY_ONLY
                If blnIsDescGroup Then
                    ConfiguredName2 = Desc_OverrideValues("DimensionName", QuestionBackEndName, DescGroup, SourceCommon, Nothing)
                Else
                    ConfiguredName2 = Desc_OverrideValues("DimensionName", QuestionBackEndName, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                End If
                If QuestionBackEndName = ConfiguredName2 Then
                    ConfiguredAnswerDisplay = oD.DisplayName
                Else
                    ConfiguredAnswerDisplay = ConfiguredName2
                End If
            Case DISPLAY_FORMAT_VALUE_ONLY
                If blnIsDescGroup Then
                    ConfiguredName2 = Desc_OverrideValues("DimensionAnswerName", StandardAnswer, DescGroup, SourceCommon, Nothing)
                Else
                    ConfiguredName2 = Desc_OverrideValues("DimensionAnswerName", StandardAnswer, oTableKey.ToString(), DescriptionClass, SourceCommon, Nothing)
                End If
                Dim ConvertedNumber As String = String.Empty
                If StandardAnswer = ConfiguredName2 Then
                    ConvertedNumber = Standard_AnswerDisplay
                Else
                    ConvertedNumber = ConfiguredName2
                End If

                ' If ReportAsDecimal is FALSE then the answer will be formatted as a fraction.  Otherwise, if bolRoundDimensions
                ' is TRUE, the answer will be rounded based upon the FractionTolerance setting.
                If IsNumeric(ConvertedNumber) AndAlso ConvertedNumber <> "NaN" Then
                    ' The same formatting rules apply as in the name-and-answer case. Here the
                    ' number text alone is the whole line.
                    If ReportAsDecimal Then
                        If bolRoundDimensions Then
                            ConvertedNumber = SharedLibrary.MathHelpers.Round(CType(ConvertedNumber, Single), FractionToleranceValue, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest).ToString
                        End If
                    Else
                        ConvertedNumber = ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(CType(ConvertedNumber, Single), FractionToleranceValue, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest)
                    End If
                End If
                ConfiguredAnswerDisplay = ConvertedNumber
        End Select

        'If the overriding function injected an exclamation point into the sub description,
        '...ignore this line
        If InStr(ConfiguredAnswerDisplay, "!") > 0 Then
            ' The same "!" rule as for questions drops the line.
            ConfiguredAnswerDisplay = Nothing
        End If
        strBack = ConfiguredAnswerDisplay

#End Region

        Return strBack
    End Function

    ''' <summary>
    ''' Formats the displayed answer in the Sub Description.
    ''' </summary>
    ''' <param name="oD">The displayed dimension.</param>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="DescGroup">The Description Group Class object.</param>
    ''' <returns>String.  The display line along with the answer (if the dimension is being displayed).</returns>
    ''' <remarks>Called from Desc_QuestionGroup_LineDisplay</remarks>
    Public Overridable Function Desc_Dimension_AnswerDisplay(ByVal oD As Dimension, ByVal SourceCommon As VSACommon,
                                                             ByVal DescGroup As clsDescriptionGroup) As String

        ' Nothing as the description object routes the call to the group lookups.
        Return Desc_Dimension_AnswerDisplay(oD, SourceCommon, DescGroup, Nothing)
    End Function
#End Region

#Region "Method to change text neatly"
    ''' <summary>
    ''' Routine that will load the Standard Description Answer display for questions.
    ''' </summary>
    ''' <param name="OrigValue">The standard description answer display</param>
    ''' <param name="SourceQuestion">The question object</param>
    ''' <param name="SourceQGroup">The question group object.  Returned as nothing if the description answer display is being processed in the WindowSet question group.</param>
    ''' <param name="SourceWindow">The window object.  Returned as nothing if the description answer display is not a custom answer (method: GetQuestionAnswerDisplay); otherwise, returned as nothing.</param>
    ''' <param name="SourceCommon">The common object</param>
    Public Overridable Function Desc_OverrideQuestionAnswerDisplay(ByVal OrigValue As String, ByVal SourceQuestion As Question,
                                                                   ByVal SourceQGroup As QuestionGroup, ByVal SourceCommon As VSACommon,
                                                                   Optional ByVal SourceWindow As Window = Nothing) As String

        ' The base implementations of these hooks return their input unchanged; overriding classes
        ' replace the value.
        Return OrigValue

    End Function

    ''' <summary>
    ''' Routine that allows the developer to change the value of bar layout.
    ''' </summary>
    ''' <param name="StandardBarLayout">The value currently assigned to the bar layout (per the orientation of the window)</param>
    ''' <param name="oGlass">The glass group object to process.</param>
    ''' <param name="ow">The window object to process.</param>
    ''' <param name="sourcecommon">The common object.</param>
    ''' <returns>String.  The override bar layout.</returns>
    ''' <remarks>Called from method GetWindowGrillType in class clsDescription</remarks>
    Public Overridable Function Desc_GrilleBarLayout(ByVal StandardBarLayout As String, ByVal oGlass As Glass,
                                                     ByVal ow As Window, ByVal sourcecommon As VSACommon) As String

        Return StandardBarLayout

    End Function

    ''' <summary>
    ''' Routine that will return a value that can be used to override the default 'no grilles' description
    ''' </summary>
    ''' <param name="NoGrillesDesc">The standard description text for no grilles ("NO GRILLES")</param>
    ''' <param name="oGlass">The glass group object to process.</param>
    ''' <param name="ow">The window object to process.</param>
    ''' <param name="sourcecommon">The common object</param>
    ''' <returns>String.  The override no grilles description.</returns>
    ''' <remarks>Called from method GetWindowGrillType in class clsDescription</remarks>
    Public Overridable Function Desc_NoGrillesDescription(ByVal NoGrillesDesc As String, ByVal oGlass As Glass,
                                                          ByVal ow As Window, ByVal sourcecommon As VSACommon) As String

        Return NoGrillesDesc

    End Function
    ''' <summary>
    ''' Routine that allows the developer to issue a specific set of units of measurement to the group level of the description.
    ''' </summary>
    ''' <param name="DescriptionClass">The description object (not used).</param>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <returns>MIREVELCommon.  The restricted unit of measurement object.</returns>
    ''' <remarks>Called from ConfigureDescLookups</remarks>
    Public Overridable Function Desc_SetRestrictedUnitsForDescription(ByVal DescriptionClass As clsDescription, ByVal SourceCommon As MIREVELCommon) As MIREVELCommon

        ' Returning SourceCommon unchanged applies no unit restriction.
        Return SourceCommon

    End Function

    ''' <summary>
    ''' Routine that allows the developer to change the value assigned to the description group text.
    ''' </summary>
    ''' <param name="strDescriptionGroupName">The description group (as listed in the lookup table) to process.</param>
    ''' <param name="strStandardDescription">The current value assigned to the description group (based upon processing to this point).</param>
    ''' <param name="DescGroup">The description group object to process.</param>
    ''' <param name="SourceCommon">The common object</param>
    ''' <returns>String.  The override description group value.</returns>
    ''' <remarks>Called from Desc_AddDescriptionGroup</remarks>
    Public Overridable Function Desc_OverrideDescriptionGroupText(ByVal strDescriptionGroupName As String, ByVal strStandardDescription As String,
                                                                  ByVal DescGroup As clsDescriptionGroup, ByVal SourceCommon As VSACommon) As String

        Return strStandardDescription

    End Function

    ''' <summary>
    ''' Routine that allows the developer to change the value assigned to the description group order.
    ''' </summary>
    ''' <param name="strDescriptionGroupName">The description group (as listed in the lookup table) to process.</param>
    ''' <param name="GroupOrder">The current value assigned to the description group order attribute (based upon processing to this point).</param>
    ''' <param name="DescGroup">The description group object to process.</param>
    ''' <param name="SourceCommon">The common object</param>
    ''' <returns>Integer.  The override description group order.</returns>
    ''' <remarks>Called from Desc_AddDescriptionGroup</remarks>
    Public Overridable Function Desc_OverrideDescriptionGroupOrder(ByVal strDescriptionGroupName As String, ByVal GroupOrder As Integer,
                                                                   ByVal DescGroup As clsDescriptionGroup, ByVal SourceCommon As VSACommon) As Integer

        'allow the developer to re-order the descriptions on a dimension-by-dimension basis
        Dim IntegerValue As Integer
        ' The group's GroupOrder attribute replaces the incoming order only when it parses as a
        ' whole number. The default "N/A", or text such as "2.5", keeps the order passed in.
        Dim OverrideValue As String = SourceCommon.LookupAttribute("13", strDescriptionGroupName, "GroupOrder", "N/A")
        If Integer.TryParse(OverrideValue, IntegerValue) Then
            GroupOrder = IntegerValue
        End If

        Return GroupOrder

    End Function

    ''' <summary>
    ''' Routine that allows the developer to change the value of an individual 'line' of description.
    ''' </summary>
    ''' <param name="strDescriptionGroupName">The description group (as listed in the lookup table) to process.</param>
    ''' <param name="strLine">The current line of the description group (based upon processing to this point).</param>
    ''' <param name="DescGroup">The description group object to process.</param>
    ''' <param name="SourceCommon">The common object</param>
    ''' <returns>String.  The override description line.</returns>
    ''' <remarks>Called from Desc_FormatGroupDescription</remarks>
    Public Overridable Function Desc_OverrideDescriptionIndividualLine(ByVal strDescriptionGroupName As String, ByVal strLine As String,
                                                                       ByVal DescGroup As clsDescriptionGroup, ByVal SourceCommon As VSACommon) As String

        Return strLine

    End Function

    ''' <summary>
    ''' Allows the code developer to override the description for each segment of the Window DLL
    ''' </summary>
    ''' <param name="SegmentName">The window segment BackEndName value</param>
    ''' <param name="OrigValue">The standard description of the segment.</param>
    ''' <param name="SourceWindowSet">The current windowset object</param>
    ''' <param name="SourceCommon">The current VSA Common object</param>
    ''' <returns>String.  The override segment description.</returns>
    ''' <remarks>Called from Desc_ProductSegment_DLL</remarks>
    Public Overridable Function Desc_OverrideDescriptionProductSegment(ByVal SegmentName As String, ByVal OrigValue As String,
                                                                       ByVal SourceWindowSet As Windowset,
                                                                       ByVal SourceCommon As VSACommon) As String

        Return OrigValue
    End Function

    ''' <summary>
    ''' Allows the code developer to override the identifier used to group the question group sub descriptions.
    ''' </summary>
    ''' <param name="SubDescID">The standard sub description identifier.</param>
    ''' <param name="oG">The question group object being processed.</param>
    ''' <param name="ParentObject">The type of the parent object.</param>
    ''' <param name="WindowCounter">The window counter.</param>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="oW">The window object being processed.</param>
    ''' <param name="DictionaryList">The description groups processed so far.</param>
    ''' <returns>String.  The override sub description identifier.</returns>
    Public Overridable Function Desc_OverrideQuestionGroupSubDescriptionIdentifier(ByVal SubDescID As String, ByVal oG As QuestionGroup,
                                                                                   ByVal ParentObject As ParentObjectType, ByVal WindowCounter As Integer,
                                                                                   ByVal SourceCommon As VSACommon, ByVal oW As Window,
                                                                                   ByVal DictionaryList As Dictionary(Of String, clsDescriptionGroup)) As String

        Return SubDescID
    End Function


#End Region

#Region "Description Building"
    ''' <summary>
    ''' Fills the unique list of sub descriptions of a description group, merging duplicates if requested.
    ''' </summary>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="DescriptionClass">The description object.</param>
    ''' <param name="DescGroup">The description group object to process.</param>
    ''' <returns>clsDescriptionGroup.  The processed description group.</returns>
    Public Overridable Function Desc_RemoveDuplicates(ByVal SourceCommon As VSACommon, ByVal DescriptionClass As clsDescription,
                                                      ByVal DescGroup As clsDescriptionGroup) As clsDescriptionGroup

        ' Fills SubStringUniqueList from SubDescList, skipping empty lines, and changes the passed
        ' group in place. The unique list is expected to start empty.
        Dim Counter As Integer
        Dim SubDesc As New clsSubDescription
        Counter = 0
        If DescGroup.SubDescList IsNot Nothing Then
            For Each SubDesc In DescGroup.SubDescList
                If Len(SubDesc.Desc) > 0 Then
                    If Not DescGroup.RemoveDuplicates Then
                        ' Without duplicate removal every line gets a distinct key by appending a
                        ' running count, e.g. "White1" and "White2", so identical lines are all
                        ' kept.
                        Counter += 1
                        DescGroup.SubStringUniqueList.Add(SubDesc.Desc & CStr(Counter), SubDesc)
                    ElseIf DescGroup.SubStringUniqueList.ContainsKey(SubDesc.Desc) Then
                        ' With duplicate removal the first entry for a text keeps its place and
                        ' collects the IDs of later copies, e.g. "1" becomes "1, 3". Those IDs
                        ' feed the location prefix.
                        DescGroup.SubStringUniqueList(SubDesc.Desc).Unique_IDs &= ", " & SubDesc.ID
                    Else
                        DescGroup.SubStringUniqueList.Add(SubDesc.Desc, SubDesc)
                    End If
                End If
            Next
        End If

        Return DescGroup
    End Function

    ''' <summary>
    ''' Builds the formatted text of a description group from its unique sub descriptions.
    ''' </summary>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="DescriptionClass">The description object.</param>
    ''' <param name="DescGroup">The description group object to process.</param>
    ''' <returns>clsDescriptionGroup.  The description group with its formatted description.</returns>
    Public Overridable Function Desc_FormatGroupDescription(ByVal SourceCommon As VSACommon, ByVal DescriptionClass As clsDescription,
                                                            ByVal DescGroup As clsDescriptionGroup) As clsDescriptionGroup

        Dim HeaderChars As String
        Dim GroupDescription As String = Nothing
        Dim SubDesc As clsSubDescription
        Dim ShowPrefix As Boolean
        Dim DescLine, LinePrefix As String

        For Each SubDesc In DescGroup.SubStringUniqueList.Values
            If Len(SubDesc.Desc) > 0 Then
                ' The CRLF separator is added before the line-override hook runs. A hook that
                ' returns empty text therefore leaves a blank line, unless nothing has been
                ' written yet.
                If Len(GroupDescription) > 0 Then
                    GroupDescription &= vbCrLf
                End If
                ' The location prefix needs ShowLocationPrefix, a non-empty LocationPrefix and IDs
                ' on the entry. With only one unique entry it also needs ShowPrefixOnSingleEntry.
                ShowPrefix = True
                If Not DescGroup.ShowLocationPrefix Then
                    ShowPrefix = False
                ElseIf Len(DescGroup.LocationPrefix) <= 0 Or Len(SubDesc.Unique_IDs) <= 0 Then
                    ShowPrefix = False
                ElseIf DescGroup.SubStringUniqueList.Count = 1 AndAlso Not DescGroup.ShowPrefixOnSingleEntry Then
                    ShowPrefix = False
                End If
                DescLine = Nothing
                If ShowPrefix Then
                    ' For example, prefix "Loc", IDs "1, 3" and text "White" give "Loc 1, 3:
                    ' White". With SplitLines, each embedded CRLF in the text is followed by the
                    ' same prefix, so every physical line is labelled.
                    LinePrefix = DescGroup.LocationPrefix & " " & SubDesc.Unique_IDs & ": "
                    DescLine = LinePrefix & SubDesc.Desc
                    If DescGroup.SplitLines Then
                        DescLine = DescLine.Replace(vbCrLf, vbCrLf & LinePrefix)
                    End If
                Else
                    DescLine &= SubDesc.Desc
                End If
                ' The hook receives the line with any prefix already applied.
                DescLine = Desc_OverrideDescriptionIndividualLine(DescGroup.HeaderBackEndName, DescLine, DescGroup, SourceCommon)
                GroupDescription &= DescLine
            End If
        Next

        HeaderChars = SECTION_HEADER_CHARS_DEFAULT
        ' Additional descriptions look up accent characters by header backend name through the
        ' description object; others look them up by the group. The default "***" gives "*** Name
        ' ***".
        If DescriptionClass IsNot Nothing AndAlso DescriptionClass.IsAdditionalDescription Then
            HeaderChars = Desc_OverrideValues("HeaderAccentCharacters", HeaderChars, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing)
        Else
            HeaderChars = Desc_OverrideValues("HeaderAccentCharacters", HeaderChars, DescGroup, SourceCommon, Nothing)
        End If
        ' A "!" anywhere in the accent setting removes the accents but keeps the header name.
        If InStr(HeaderChars, "!") > 0 Then
            HeaderChars = ""
        End If
        ' The header is added only to a group that produced text and has ShowHeaderName set. Trim
        ' then removes spaces at both ends of the whole text, such as the leading space left when
        ' the accents are removed.
        If Len(GroupDescription) > 0 AndAlso DescGroup.ShowHeaderName AndAlso Len(GroupDescription) > 0 Then
            GroupDescription = HeaderChars & " " & DescGroup.HeaderDisplayName & " " & HeaderChars & vbCrLf & GroupDescription
            GroupDescription = Trim(GroupDescription)
        End If
        ' A group with no non-empty lines stores Nothing here.
        DescGroup.FormattedGroupDescription = GroupDescription
        GroupDescription = Nothing

        Return DescGroup
    End Function

    ''' <summary>
    ''' Allows the code developer to add custom description groups.
    ''' </summary>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="DescriptionClass">The description object.</param>
    ''' <param name="DescGroupList">The current list of description groups.</param>
    ''' <returns>List.  The list of description groups.</returns>
    Public Overridable Function Desc_AddCustomDescriptionGroups(ByVal SourceCommon As VSACommon, ByVal DescriptionClass As clsDescription,
                                                                ByVal DescGroupList As List(Of clsDescriptionGroup)) As List(Of clsDescriptionGroup)

        Return DescGroupList
    End Function

    ''' <summary>
    ''' Joins the formatted description groups into the full line item description.
    ''' </summary>
    ''' <param name="SourceCommon">The common object.</param>
    ''' <param name="DescriptionClass">The description object to process.</param>
    ''' <returns>clsDescription.  The description object with its full line item description.</returns>
    Public Overridable Function Desc_BuildLineItemDescription(ByVal SourceCommon As VSACommon, ByVal DescriptionClass As clsDescription) As clsDescription

        Dim DescGroup As clsDescriptionGroup
        Dim ShowDescGroup As Boolean
        Dim LineFeedCount, LineFeedIndex As Integer

        ' Groups are appended in DescGroupList order, so any ordering must be settled before this
        ' runs.
        For Each DescGroup In DescriptionClass.DescGroupList
            ShowDescGroup = True
            ' ShowDescGroup is looked up by header backend name and defaults to shown.
            ShowDescGroup = Desc_OverrideSettings("ShowDescGroup", ShowDescGroup, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            If Len(DescGroup.FormattedGroupDescription) > 0 Then
                If ShowDescGroup Then
                    ' Separators go only between groups, never before the first text.
                    ' LineFeedCount defaults to 1. An override that is not whole-number text, or a
                    ' value of 0 or less, adds no break.
                    If Len(DescriptionClass.FullLineItemDescription) > 0 Then
                        LineFeedCount = 1
                        If DescriptionClass.IsAdditionalDescription Then
                            Integer.TryParse(Desc_OverrideValues("LineFeedCount", LineFeedCount.ToString(), DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon, Nothing), LineFeedCount)
                        Else
                            Integer.TryParse(Desc_OverrideValues("LineFeedCount", LineFeedCount.ToString(), DescGroup, SourceCommon, Nothing), LineFeedCount)
                        End If
                        ' Groups left out of the line item description add no separator either.
                        If DescGroup.AddToLineItemShortDescription Then
                            For LineFeedIndex = 1 To LineFeedCount
                                DescriptionClass.FullLineItemDescription &= vbCrLf
                            Next
                        End If
                    End If
                    If DescGroup.AddToLineItemShortDescription Then
                        DescriptionClass.FullLineItemDescription &= DescGroup.FormattedGroupDescription
                    End If
                    ' ExtraFields must hold an ArrayList. Every shown group with text is recorded
                    ' there as "Description_<StoreTo>_<HeaderBackEndName>", even when
                    ' AddToLineItemShortDescription keeps it out of the full description.
                    DirectCast(SourceCommon.ExtraFields, ArrayList).Add(New ZALDETIA.CommonLibrary.NameValue.clsNameValue("Description_" & DescriptionClass.StoreTo & "_" & DescGroup.HeaderBackEndName, DescGroup.FormattedGroupDescription))
                End If
            End If
        Next

        Return DescriptionClass
    End Function
#End Region

End Class
