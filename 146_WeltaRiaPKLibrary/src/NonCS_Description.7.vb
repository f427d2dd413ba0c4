' Builds the grille, mull, static-text and wrapping-question entries of product descriptions by
' feeding values into each Description through its AddItem, AddQuestion, UsesItem and
' AddStaticText members. Each Add method first computes its values once from the source window,
' glass, mull or question group, then loops over the supplied descriptions. Full descriptions
' receive every item under a fixed section name. Other descriptions receive an item only when
' UsesItem reports that they use its key, and then under a partial-description section name with
' the sequence number from that lookup. GetApplicableDescriptions filters descriptions by their
' restriction lists for the grille and wrapping paths.
Option Explicit On
Option Strict On

Imports System.Math
Imports System.Text
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia
Imports ZALDETIA.WindowClassLibrary


Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region "Methods..."

    ''' <summary>
    ''' Adds grille application, pattern, layout and question entries for each glass of SourceWindow
    ''' to the descriptions that apply to that glass. The layout string and the ordered layout
    ''' question list are built per glass before the description loop, so every description for that
    ''' glass sees the same values.
    ''' </summary>
    Private Sub AddGrilleData( _
    ByVal descriptions As IEnumerable(Of Description), _
    ByVal SourceWindow As AWindow, _
    ByVal WindowIndex As Integer)

        Dim app As AGrilleApp = SourceWindow.Grilleapp
        Dim pattern As AGrillePattern = SourceWindow.Grillepattern

        ' Both objects are read for every glass below (GAI, GPI, DisplayName, Questions), so a
        ' missing one ends the whole method rather than skipping a single glass.
        If app Is Nothing OrElse pattern Is Nothing Then Exit Sub

        ' The count is kept because it also decides how glass segments are numbered further down.
        Dim glassCount As Integer = SourceWindow.glass.Count

        For glassIndex = 0 To glassCount - 1
            Dim currentGlass As Glass = SourceWindow.glass(glassIndex)
            ' Each glass is passed as the wrapping to filter on, so a description restricted to
            ' particular wrappings receives only the grille entries of glasses its
            ' RestrictedWrappings list contains.
            Dim applicableDescriptions As DescriptionList = GetApplicableDescriptions(descriptions, currentGlass)

            ' A glass with no applicable description is skipped entirely; no layout is computed
            ' for it.
            If applicableDescriptions.Count > 0 Then
                ' patternName starts as the pattern's display name and may be rewritten below for
                ' a double sunburst and extended with the hub type, while the GrillePattern item
                ' value stays pattern.GPI.
                Dim patternName As String = pattern.DisplayName
                Dim layoutValue As String = String.Empty
                Dim layoutList As New StringBuilder()
                Dim layoutQuestions As New List(Of Question)
                ' layoutNeeded becomes True only when both IDs are non-zero and the division type
                ' question exists with an answer other than None; full descriptions use it to
                ' choose between the detailed grille entries and a single None layout item.
                Dim layoutNeeded As Boolean = False
                ' A zero GAI or GPI leaves layoutValue empty, layoutQuestions empty and
                ' layoutNeeded False.
                If app.GAI <> 0 AndAlso pattern.GPI <> 0 Then
                    ' allQuestions is a separate list filled from the glass, so removing the
                    ' questions consumed by the layout below does not alter
                    ' currentGlass.Questions; whatever remains is appended after the layout
                    ' questions at the end.
                    Dim allQuestions As New List(Of Question)
                    For Each q As Question In currentGlass.Questions
                        allQuestions.Add(q)
                    Next

                    ' When present, the division type question is the first entry of
                    ' layoutQuestions, even when its value is None and no further layout is built.
                    Dim divisionType As Question = currentGlass.Questions(GRILLE_DIVISION_TYPE_QUESTION_NAME)
                    If divisionType IsNot Nothing Then
                        allQuestions.Remove(divisionType)
                        layoutQuestions.Add(divisionType)
                        ' For a None division type, layoutQuestions holds only this one question
                        ' and layoutValue stays empty.
                        If divisionType.CurrentStringValue <> "None" Then

                            layoutNeeded = True

                            Dim gridsNumberH As Question = Nothing
                            Dim gridsNumberV As Question = Nothing
                            Dim vertBars As Question = Nothing
                            Dim horzBars As Question = Nothing
                            Dim radBarsNumber As Question = Nothing
                            Dim spokeNumber As Question = Nothing
                            Dim spokeType As Question = Nothing


                            'grid dimensions
                            gridsNumberH = currentGlass.Questions(GRILLE_QUESTION_NUMBER_WIDE)
                            ' Each question found below is moved from allQuestions to
                            ' layoutQuestions whether or not it is visible; visibility only
                            ' decides whether its value contributes text to the layout string.
                            If gridsNumberH IsNot Nothing Then
                                If gridsNumberH.Visible Then
                                    layoutList.Append(gridsNumberH.CurrentFloatValue.ToString())
                                    layoutList.Append("W")
                                End If
                                allQuestions.Remove(gridsNumberH)
                                layoutQuestions.Add(gridsNumberH)
                            End If

                            ' Example: 3 wide and 2 high, both visible, give "3W2H" so far, using
                            ' the default ToString formatting of the Single values.
                            gridsNumberV = currentGlass.Questions(GRILLE_QUESTION_NUMBER_HIGH)
                            If gridsNumberV IsNot Nothing Then
                                If gridsNumberV.Visible Then
                                    layoutList.Append(gridsNumberV.CurrentFloatValue.ToString())
                                    layoutList.Append("H")
                                End If
                                allQuestions.Remove(gridsNumberV)
                                layoutQuestions.Add(gridsNumberV)
                            End If

                            'horizontal and vertical bars
                            vertBars = currentGlass.Questions(GRILLE_QUESTION_VERTICAL_BARS)
                            ' Bar letters are added only when both the vertical and the horizontal
                            ' bar questions exist; if either is missing, neither is moved here, so
                            ' they stay in allQuestions and are appended later with the rest.
                            If vertBars IsNot Nothing Then
                                horzBars = currentGlass.Questions(GRILLE_QUESTION_HORIZONTAL_BARS)
                                If horzBars IsNot Nothing Then
                                    ' Separates the bar letters from the grid dimensions; when no
                                    ' dimension text was written, no leading space is added.
                                    If layoutList.Length > 0 Then layoutList.Append(" ")
                                    Dim vertBarsStringValue As String = vertBars.CurrentStringValue
                                    ' Letters come from substring tests on the answer text, so an
                                    ' answer naming several positions yields several letters, in
                                    ' the fixed order L, R, C for vertical and T, B, C for
                                    ' horizontal. Example: a vertical answer containing only the
                                    ' left-bars name and a horizontal answer containing only the
                                    ' top-bars name turn "3W2H" into "3W2H LT".
                                    If vertBarsStringValue.Contains(GRILLE_QUESTION_VERT_BARS_LEFT_BARS) Then
                                        layoutList.Append("L")
                                    End If
                                    If vertBarsStringValue.Contains(GRILLE_QUESTION_VERT_BARS_RIGHT_BARS) Then
                                        layoutList.Append("R")
                                    End If
                                    If vertBarsStringValue.Contains("Center") Then
                                        layoutList.Append("C")
                                    End If
                                    Dim horzBarsStringValue As String = horzBars.CurrentStringValue
                                    If horzBarsStringValue.Contains(GRILLE_QUESTION_HORZ_BARS_TOP_BARS) Then
                                        layoutList.Append("T")
                                    End If
                                    If horzBarsStringValue.Contains(GRILLE_QUESTION_HORZ_BARS_BOTTOM_BARS) Then
                                        layoutList.Append("B")
                                    End If
                                    If horzBarsStringValue.Contains("Center") Then
                                        layoutList.Append("C")
                                    End If

                                    allQuestions.Remove(vertBars)
                                    layoutQuestions.Add(vertBars)
                                    allQuestions.Remove(horzBars)
                                    layoutQuestions.Add(horzBars)
                                End If
                            End If

                            'radiating bars
                            radBarsNumber = currentGlass.Questions(GRILLE_QUESTION_NUMBER_OF_RADIUS_BARS)
                            If radBarsNumber IsNot Nothing Then
                                ' Radial bar text and the hub type only apply when the count is
                                ' above zero; a zero or negative count adds no text, yet the
                                ' question is still moved to layoutQuestions below.
                                Dim radialBars As Single = radBarsNumber.CurrentFloatValue
                                If radialBars > 0 Then
                                    If radBarsNumber.Visible Then
                                        layoutList.Append(radialBars.ToString())
                                        layoutList.Append("R")
                                        ' Two visible radial bars append "2R" directly after any
                                        ' earlier text, with no separator, and turn a sunburst
                                        ' pattern name into the double-sunburst name; a hidden
                                        ' count changes neither.
                                        If radialBars = 2 AndAlso patternName.Contains(GRILLE_SUNBURST_PATTERN_NAME) Then
                                            patternName = patternName.Replace(GRILLE_SUNBURST_PATTERN_NAME, GRILLE_DOUBLE_SUNBURST_PATTERN_NAME)
                                        End If
                                    End If
                                    'spokes
                                    spokeType = currentGlass.Questions(GRILLE_QUESTION_HUB_TYPE)
                                    ' The hub type is appended to patternName rather than to the
                                    ' layout string, whenever the radial count is positive,
                                    ' whether or not the count or hub type question is visible.
                                    ' Adding it here puts it ahead of the radial count question in
                                    ' layoutQuestions.
                                    If spokeType IsNot Nothing Then
                                        patternName = patternName & GRILLE_HUB_TYPE_CONJUNCTION & spokeType.CurrentStringValue
                                        allQuestions.Remove(spokeType)
                                        layoutQuestions.Add(spokeType)
                                    End If
                                End If
                                allQuestions.Remove(radBarsNumber)
                                layoutQuestions.Add(radBarsNumber)
                            End If

                            ' Spoke counts add their "S" text independently of the radial bar
                            ' count, again with no separator from earlier text.
                            spokeNumber = currentGlass.Questions(GRILLE_QUESTION_NUMBER_OF_SPOKES)
                            If spokeNumber IsNot Nothing Then
                                If spokeNumber.Visible Then
                                    layoutList.Append(spokeNumber.CurrentFloatValue.ToString())
                                    layoutList.Append("S")
                                End If

                                allQuestions.Remove(spokeNumber)
                                layoutQuestions.Add(spokeNumber)
                            End If

                            'radial bar pattern
                            spokeType = currentGlass.Questions(GRILLE_QUESTION_SPOKE_CONFIGURATION)
                            If spokeType IsNot Nothing Then
                                ' The spoke configuration question reuses the spokeType variable;
                                ' its text is added after a space only when it is visible,
                                ' answered and not the normal configuration, so the normal case
                                ' leaves the layout string unchanged.
                                If spokeType.Visible AndAlso spokeType.CurrentAnswer IsNot Nothing AndAlso spokeType.CurrentStringValue <> GRILLE_NORMAL_SPOKE_CONFIG_NAME Then
                                    layoutList.Append(" ")
                                    layoutList.Append(spokeType.CurrentStringValue)
                                End If
                                allQuestions.Remove(spokeType)
                                layoutQuestions.Add(spokeType)
                            End If

                            ' layoutValue is fixed here and used unchanged for both the full and
                            ' the partial GrilleLayout items.
                            layoutValue = layoutList.ToString()

                            ' Glass questions not consumed by the layout follow in their original
                            ' order, so layoutQuestions also carries them, after the layout
                            ' questions.
                            For Each q As Question In allQuestions
                                layoutQuestions.Add(q)
                            Next q

                        End If

                    End If

                End If

                ' A one-entry stack pairing the source window with its index as text; the same
                ' stack instance is passed to every AddItem and AddQuestion call for this glass.
                Dim allWindows As New Stack(Of KeyValuePair(Of AWindow, String))

                allWindows.Push(New KeyValuePair(Of AWindow, String)(SourceWindow, WindowIndex.ToString()))

                ' Segment indices are zero-based only for a single-glass window: one glass gives
                ' 0, while three glasses give 1, 2 and 3.
                Dim glassSegmentIndex As Integer = glassIndex
                If glassCount > 1 Then
                    glassSegmentIndex = glassSegmentIndex + 1
                End If

                For Each desc In applicableDescriptions
                    ' Full descriptions get every grille entry under GRILLE_SECTION_NAME with no
                    ' sequence number; the Else branch further down handles partial descriptions.
                    If desc.IsFullDescription Then
                        ' Without a required layout, a full description gets only a GrilleLayout
                        ' item whose value and display value are "None", and no application or
                        ' pattern items.
                        If layoutNeeded Then
                            ' The boolean argument is app.GAI <> 0, which is True on this path
                            ' because layoutNeeded can only be set when GAI is non-zero.
                            desc.AddItem( _
                                GRILLE_SECTION_NAME, _
                                GRILLE_SECTION_NAME, _
                                Nothing, _
                                currentGlass, _
                                SegmentKeyType.Glass, _
                                glassSegmentIndex, _
                                Nothing, _
                                allWindows, _
                                "GrilleApp", _
                                app.GAI.ToString(), _
                                ITEM_DISPLAY_GRILLE_APP, _
                                app.DisplayName, _
                                app.GAI <> 0, _
                                ItemDisplayType.ValueOnly, _
                                Nothing, _
                                ItemType.Grille)
                            ' Uses patternName, so the display value includes any double-sunburst
                            ' rename and hub type suffix built above.
                            desc.AddItem( _
                                GRILLE_SECTION_NAME, _
                                GRILLE_SECTION_NAME, _
                                Nothing, _
                                currentGlass, _
                                SegmentKeyType.Glass, _
                                glassSegmentIndex, _
                                Nothing, _
                                allWindows, _
                                "GrillePattern", _
                                pattern.GPI.ToString(), _
                                ITEM_DISPLAY_GRILLE_PATTERN, _
                                patternName, _
                                pattern.GPI <> 0, _
                                ItemDisplayType.ValueOnly, _
                                Nothing, _
                                ItemType.Grille)
                            ' Application questions are added with their own Visible flag before
                            ' the layout item, so the description receives them ahead of the
                            ' layout entries.
                            If app.GAI <> 0 AndAlso pattern.GPI <> 0 Then
                                'flat
                                For Each q As Question In app.Questions
                                    desc.AddQuestion( _
                                        GRILLE_SECTION_NAME, _
                                        GRILLE_SECTION_NAME, _
                                        q, _
                                        currentGlass, _
                                        SegmentKeyType.Glass, _
                                        glassSegmentIndex, _
                                        Nothing, _
                                        Nothing, _
                                        allWindows, _
                                        q.Visible)
                                Next q
                                ' The layout string serves as both value and display value, e.g.
                                ' "3W2H LT".
                                desc.AddItem(GRILLE_SECTION_NAME, _
                                             GRILLE_SECTION_NAME, _
                                             Nothing, _
                                            currentGlass, _
                                            SegmentKeyType.Glass, _
                                            glassSegmentIndex, _
                                            Nothing, _
                                            allWindows, _
                                            "GrilleLayout", _
                                            layoutValue, _
                                            ITEM_DISPLAY_GRILLE_LAYOUT, _
                                            layoutValue, _
                                            True, _
                                            ItemDisplayType.ValueOnly, _
                                            Nothing, _
                                            ItemType.Grille)

                                ' Layout questions, and the leftover glass questions after them,
                                ' pass False where the application questions pass their own
                                ' Visible flag.
                                For Each q As Question In layoutQuestions
                                    desc.AddQuestion( _
                                        GRILLE_SECTION_NAME, _
                                        GRILLE_SECTION_NAME, _
                                        q, _
                                        currentGlass, _
                                        SegmentKeyType.Glass, _
                                        glassSegmentIndex, _
                                        Nothing, _
                                        Nothing, _
                                        allWindows, _
                                        False)
                                Next q

                            End If
                        Else
                            ' This fixed None item is what a full description records for a glass
                            ' whose division type is None, whose division question is absent, or
                            ' whose application or pattern ID is zero.
                            desc.AddItem( _
                                 GRILLE_SECTION_NAME, _
                                 GRILLE_SECTION_NAME, _
                                 Nothing, _
                                 currentGlass, _
                                 SegmentKeyType.Glass, _
                                 glassSegmentIndex, _
                                 Nothing, _
                                 allWindows, _
                                 "GrilleLayout", _
                                 "None", _
                                 "GrilleLayout", _
                                 "None", _
                                 True, _
                                 ItemDisplayType.ValueOnly, _
                                 Nothing, _
                                 ItemType.Grille)
                        End If
                    Else
                        ' Partial descriptions receive only the items they use;
                        ' sectionSequenceNumber is handed to UsesItem and then to AddItem as the
                        ' sequence number within the partial section.
                        Dim sectionSequenceNumber As Integer
                        ' Each grille item goes into its own partial section name, such as
                        ' PARTIAL_DESC_GRILLES_GRILLE_APP_SECTION_NAME for the application, rather
                        ' than the shared grille section.
                        If desc.UsesItem(GRILLE_SECTION_NAME, "GrilleApp", sectionSequenceNumber) Then
                            desc.AddItem( _
                                PARTIAL_DESC_GRILLES_GRILLE_APP_SECTION_NAME, _
                                PARTIAL_DESC_GRILLES_GRILLE_APP_SECTION_NAME, _
                                sectionSequenceNumber, _
                                currentGlass, _
                                SegmentKeyType.Glass, _
                                glassSegmentIndex, _
                                Nothing, _
                                allWindows, _
                                "GrilleApp", _
                                app.GAI.ToString(), _
                                ITEM_DISPLAY_GRILLE_APP, _
                                app.DisplayName, _
                                app.GAI <> 0, _
                                ItemDisplayType.ValueOnly, _
                                Nothing, _
                                ItemType.Grille)
                        End If

                        ' Reset before every lookup so that a number left from the previous lookup
                        ' is not carried into the next item.
                        sectionSequenceNumber = 0
                        If desc.UsesItem(GRILLE_SECTION_NAME, "GrillePattern", sectionSequenceNumber) Then
                            desc.AddItem( _
                                PARTIAL_DESC_GRILLES_GRILLE_PATTERN_SECTION_NAME, _
                                PARTIAL_DESC_GRILLES_GRILLE_PATTERN_SECTION_NAME, _
                                sectionSequenceNumber, _
                                currentGlass, _
                                SegmentKeyType.Glass, _
                                glassSegmentIndex, _
                                Nothing, _
                                allWindows, _
                                "GrillePattern", _
                                pattern.GPI.ToString(), _
                                ITEM_DISPLAY_GRILLE_PATTERN, _
                                patternName, _
                                pattern.GPI <> 0, _
                                ItemDisplayType.ValueOnly, _
                                Nothing, _
                                ItemType.Grille)
                        End If

                        ' Unlike the full path, this does not test layoutNeeded: with non-zero IDs
                        ' but a None division type, the application questions are still added and
                        ' a used GrilleLayout item gets an empty layoutValue.
                        If app.GAI <> 0 AndAlso pattern.GPI <> 0 Then
                            'FLAT
                            For Each q As Question In app.Questions
                                desc.AddQuestion( _
                                    GRILLE_SECTION_NAME, _
                                    GRILLE_SECTION_NAME, _
                                    q, _
                                    currentGlass, _
                                    SegmentKeyType.Glass, _
                                    glassSegmentIndex, _
                                    Nothing, _
                                    Nothing, _
                                    allWindows, _
                                    q.Visible)
                            Next q

                            sectionSequenceNumber = 0

                            If desc.UsesItem(GRILLE_SECTION_NAME, "GrilleLayout", sectionSequenceNumber) Then

                                desc.AddItem(PARTIAL_DESC_GRILLES_GRILLE_LAYOUT_SECTION_NAME, _
                                              PARTIAL_DESC_GRILLES_GRILLE_LAYOUT_SECTION_NAME, _
                                              sectionSequenceNumber, _
                                             currentGlass, _
                                             SegmentKeyType.Glass, _
                                             glassSegmentIndex, _
                                             Nothing, _
                                             allWindows, _
                                             "GrilleLayout", _
                                             layoutValue, _
                                             ITEM_DISPLAY_GRILLE_LAYOUT, _
                                             layoutValue, _
                                             True, _
                                             ItemDisplayType.ValueOnly, _
                                             Nothing, _
                                             ItemType.Grille)
                            End If

                            ' In partial descriptions too, layout questions go under the shared
                            ' grille section with False, without any UsesItem check.
                            For Each q As Question In layoutQuestions
                                desc.AddQuestion( _
                                    GRILLE_SECTION_NAME, _
                                    GRILLE_SECTION_NAME, _
                                    q, _
                                    currentGlass, _
                                    SegmentKeyType.Glass, _
                                    glassSegmentIndex, _
                                    Nothing, _
                                    Nothing, _
                                    allWindows, _
                                    False)
                            Next q

                        End If
                    End If

                Next

            End If
        Next glassIndex

    End Sub


    ''' <summary>
    ''' Adds the mull data.
    ''' </summary>
    ''' <param name="descriptions">The descriptions.</param>
    ''' <param name="SourceMull">The source mull.</param>
    ''' <param name="MullIndex">Index of the mull.</param>
    Private Sub AddMullData( _
    ByVal descriptions As IEnumerable(Of Description), _
    ByVal SourceMull As Mull, _
    ByVal MullIndex As Integer)

        'Private method to get any mull values needed for the description

        Dim selectedOption As MullOption = SourceMull.SelectedMullOption
        ' All mull values are computed once from SourceMull before the description loop; an empty
        ' option name later suppresses the option item in both full and partial descriptions.
        Dim mullOptionName As String = String.Empty
        If Not selectedOption Is Nothing Then
            mullOptionName = selectedOption.DisplayName
        End If
        ' Orientation text is the enum member name, used as both value and display text.
        Dim mullOrientationDesc As String = SourceMull.MullOrientation.ToString()
        Dim availabilityAnswer As Answer = Nothing
        Dim mullValue As String = String.Empty
        Dim mullValueDispValue As String = String.Empty
        ' The mull value comes only from a visible current answer; otherwise mullValue stays empty
        ' and no MullValue item is added.
        availabilityAnswer = SourceMull.CurrentAnswer
        If Not availabilityAnswer Is Nothing Then
            If availabilityAnswer.Visible Then
                mullValue = availabilityAnswer.BackendName
                mullValueDispValue = availabilityAnswer.DisplayName
            End If
        End If
        ' The type name is the enum member name with every "Mull" removed; its display form is
        ' produced by BreakSentenceCaseString.
        Dim mullTypeName As String = SourceMull.MullType.ToString().Replace("Mull", "")
        Dim mullTypeDesc As String = BreakSentenceCaseString(mullTypeName)
        Dim mullWidth As String = String.Empty
        Dim mullHeight As String = String.Empty
        ' Width and height are swapped for horizontal mulls so that mullWidth receives the
        ' thickness suffix and mullHeight the length suffix. Example: a horizontal mull with Width
        ' 48 and Height 2 gives mullWidth "2" and mullHeight "48".
        Select Case SourceMull.MullOrientation
            Case MullOrientations.Vertical
                mullHeight = SourceMull.Height.ToString
                mullWidth = SourceMull.Width.ToString
            Case MullOrientations.Horizontal
                mullHeight = SourceMull.Width.ToString
                mullWidth = SourceMull.Height.ToString
        End Select
        ' For an orientation other than the two cases above, both numbers stay empty and only the
        ' suffixes remain.
        mullWidth = mullWidth & MULL_THICKNESS_SUFFIX
        mullHeight = mullHeight & MULL_LENGTH_SUFFIX
        ' Continuing the example, mullSize is "2" plus the thickness suffix, then ", ", then "48"
        ' plus the length suffix.
        Dim mullSize As String = mullWidth & ", " & mullHeight

        Dim availabiltyQuestion As ExtensibleMullQuestion

        ' Full descriptions get every mull item under MULL_SECTION_NAME; others get each item only
        ' when UsesItem reports it, under a per-item partial section name.
        For Each desc In descriptions
            If desc.IsFullDescription Then
                desc.AddItem(MULL_SECTION_NAME, MULL_SECTION_NAME, Nothing, SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_ORIENTATION, mullOrientationDesc, _
                ITEM_DISPLAY_MULL_ORIENTATION, mullOrientationDesc, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                desc.AddItem(MULL_SECTION_NAME, MULL_SECTION_NAME, Nothing, SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_TYPE, mullTypeName, _
                ITEM_DISPLAY_MULL_TYPE, mullTypeDesc, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                ' In full descriptions the option and value items pass False as the boolean
                ' argument, while the orientation, type and size items pass True.
                If mullOptionName <> String.Empty Then
                    desc.AddItem(MULL_SECTION_NAME, MULL_SECTION_NAME, Nothing, SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_OPTION, selectedOption.BackendName, _
                    ITEM_DISPLAY_MULL_OPTION, mullOptionName, False, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                End If
                If mullValue <> String.Empty Then
                    desc.AddItem(MULL_SECTION_NAME, MULL_SECTION_NAME, Nothing, SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, "MullValue", mullValue, _
                    ITEM_DISPLAY_MULL_VALUE, mullValueDispValue, False, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                End If
                If mullSize <> String.Empty Then
                    desc.AddItem(MULL_SECTION_NAME, MULL_SECTION_NAME, Nothing, SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_SIZE, mullSize, _
                    ITEM_DISPLAY_MULL_SIZE, mullSize, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                End If
                ' Extra questions come from the selected option, so a mull with no selected option
                ' contributes none.
                If Not selectedOption Is Nothing Then
                    For Each availabiltyQuestion In SourceMull.QuestionsForSelectedOption

                        Dim availabilityStringValue As String = String.Empty
                        Dim availabilityDispStringValue As String = String.Empty
                        ' List questions use the current answer's backend and display names, float
                        ' and string questions use their value for both; any other type, or an
                        ' unanswered list question, leaves both empty but the item is still added.
                        Select Case availabiltyQuestion.QuestionType
                            Case QuestionTypes.MultiSelectList, QuestionTypes.SingleSelectList
                                Dim qAnswer As ExtensibleMullAnswer = availabiltyQuestion.CurrentAnswer
                                If Not qAnswer Is Nothing Then
                                    availabilityStringValue = qAnswer.BackendName
                                    availabilityDispStringValue = qAnswer.DisplayName
                                Else
                                    'do nothing
                                End If

                            Case QuestionTypes.FloatWithCustom
                                availabilityStringValue = availabiltyQuestion.CurrentFloatValue.ToString
                                availabilityDispStringValue = availabilityStringValue
                            Case QuestionTypes.StringWithCustom
                                availabilityStringValue = availabiltyQuestion.CurrentStringValue
                                availabilityDispStringValue = availabilityStringValue
                        End Select

                        ' Each option question becomes a KeyAndValue item keyed by the question's
                        ' backend name and labelled with its display name.
                        desc.AddItem(MULL_SECTION_NAME, MULL_SECTION_NAME, Nothing, SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, availabiltyQuestion.BackendName, availabilityStringValue, _
                        availabiltyQuestion.DisplayName, availabilityDispStringValue, False, ItemDisplayType.KeyAndValue, Nothing, ItemType.Mull)
                    Next

                End If
            Else
                ' Same sequence-number handling as the grille partial path: reset to 0 before each
                ' UsesItem lookup, then passed to AddItem.
                Dim sectionSequenceNumber As Integer
                If desc.UsesItem(MULL_SECTION_NAME, ITEM_KEY_MULL_ORIENTATION, sectionSequenceNumber) Then
                    desc.AddItem(PARTIAL_DESC_MULLS_MULL_ORIENTATION_SECTION_NAME, PARTIAL_DESC_MULLS_MULL_ORIENTATION_SECTION_NAME, sectionSequenceNumber, _
                    SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_ORIENTATION, mullOrientationDesc, _
                    ITEM_DISPLAY_MULL_ORIENTATION, mullOrientationDesc, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                End If

                sectionSequenceNumber = 0
                If desc.UsesItem(MULL_SECTION_NAME, ITEM_KEY_MULL_TYPE, sectionSequenceNumber) Then
                    desc.AddItem(PARTIAL_DESC_MULLS_MULL_TYPE_SECTION_NAME, PARTIAL_DESC_MULLS_MULL_TYPE_SECTION_NAME, sectionSequenceNumber, _
                    SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_TYPE, mullTypeName, _
                    ITEM_DISPLAY_MULL_TYPE, mullTypeDesc, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                End If

                sectionSequenceNumber = 0
                ' The option and value items are looked up only when their values exist; here they
                ' pass True as the boolean argument, unlike in the full path.
                If mullOptionName <> String.Empty Then
                    If desc.UsesItem(MULL_SECTION_NAME, ITEM_KEY_MULL_OPTION, sectionSequenceNumber) Then
                        desc.AddItem(PARTIAL_DESC_MULLS_MULL_OPTION_SECTION_NAME, PARTIAL_DESC_MULLS_MULL_OPTION_SECTION_NAME, sectionSequenceNumber, _
                        SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_OPTION, selectedOption.BackendName, _
                        ITEM_DISPLAY_MULL_OPTION, mullOptionName, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                    End If

                End If

                sectionSequenceNumber = 0
                If mullValue <> String.Empty Then
                    If desc.UsesItem(MULL_SECTION_NAME, "MullValue", sectionSequenceNumber) Then
                        desc.AddItem(PARTIAL_DESC_MULLS_MULL_VALUE_SECTION_NAME, PARTIAL_DESC_MULLS_MULL_VALUE_SECTION_NAME, sectionSequenceNumber, _
                        SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, "MullValue", mullValue, _
                        ITEM_DISPLAY_MULL_VALUE, mullValueDispValue, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                    End If

                End If

                sectionSequenceNumber = 0
                If mullSize <> String.Empty Then
                    If desc.UsesItem(MULL_SECTION_NAME, ITEM_KEY_MULL_SIZE, sectionSequenceNumber) Then
                        desc.AddItem(PARTIAL_DESC_MULLS_MULL_SIZE_SECTION_NAME, PARTIAL_DESC_MULLS_MULL_SIZE_SECTION_NAME, sectionSequenceNumber, _
                        SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, ITEM_KEY_MULL_SIZE, mullSize, _
                        ITEM_DISPLAY_MULL_SIZE, mullSize, True, ItemDisplayType.ValueOnly, Nothing, ItemType.Mull)
                    End If

                End If

                If Not selectedOption Is Nothing Then
                    For Each availabiltyQuestion In SourceMull.QuestionsForSelectedOption
                        ' Each option question is looked up in the mull section by its backend
                        ' name, with the sequence number reset first.
                        sectionSequenceNumber = 0
                        If desc.UsesItem(MULL_SECTION_NAME, availabiltyQuestion.BackendName, sectionSequenceNumber) Then
                            Dim availabilityStringValue As String = String.Empty
                            Dim availabilityDispStringValue As String = String.Empty
                            Select Case availabiltyQuestion.QuestionType
                                Case QuestionTypes.MultiSelectList, QuestionTypes.SingleSelectList
                                    Dim qAnswer As ExtensibleMullAnswer = availabiltyQuestion.CurrentAnswer
                                    If Not qAnswer Is Nothing Then
                                        availabilityStringValue = qAnswer.BackendName
                                        availabilityDispStringValue = qAnswer.DisplayName
                                    Else
                                        'do nothing
                                    End If
                                Case QuestionTypes.FloatWithCustom
                                    availabilityStringValue = availabiltyQuestion.CurrentFloatValue.ToString()
                                    availabilityDispStringValue = availabilityStringValue
                                Case QuestionTypes.StringWithCustom
                                    availabilityStringValue = availabiltyQuestion.CurrentStringValue
                                    availabilityDispStringValue = availabilityStringValue
                            End Select

                            ' Each used question gets its own section, "Mulls - " followed by the
                            ' backend name, rather than a constant partial section name.
                            Dim sectionName = "Mulls" & " - " & availabiltyQuestion.BackendName
                            desc.AddItem(sectionName, sectionName, sectionSequenceNumber, _
                                SourceMull, SegmentKeyType.Mull, MullIndex, Nothing, availabiltyQuestion.BackendName, availabilityStringValue, _
                                availabiltyQuestion.DisplayName, availabilityDispStringValue, True, ItemDisplayType.KeyAndValue, Nothing, ItemType.Mull)
                        End If
                    Next
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Adds the static text.
    ''' </summary>
    ''' <param name="descriptions">The descriptions.</param>
    Private Sub AddStaticText( _
    ByVal descriptions As IEnumerable(Of Description))

        ' Delegates entirely to each description; no filtering by wrapping is applied here.
        For Each desc In descriptions
            desc.AddStaticText()
        Next desc

    End Sub


    ''' <summary>
    ''' Gets the applicable descriptions from those in the collection of all descriptions. This routine is only necessary
    ''' while the ZALDETIADescription property for wrappings are collections of descriptions instead of a single application-
    ''' specific description. This function can be eliminated when we get to the PKObjectModel interpreter.
    ''' </summary>
    ''' <param name="descriptions">The descriptions.</param>
    ''' <param name="SourceWrapping">The source wrapping. Used to split out the applicable sub-sections from a single description
    ''' record.</param>
    Private Function GetApplicableDescriptions( _
    ByVal descriptions As IEnumerable(Of Description), _
    ByVal SourceWrapping As MIREVELWrapping) As DescriptionList

        ' Builds a new list in input order; an empty input gives an empty list, which callers test
        ' with Count before adding anything.
        Dim result As New DescriptionList()

        ' A description is kept when its RestrictedWindowsets list is empty or its
        ' RestrictedWrappings list contains SourceWrapping; the two lists are tested
        ' independently.
        For Each desc In descriptions
            If desc.RestrictedWindowsets.Count = 0 OrElse _
            desc.RestrictedWrappings.Contains(SourceWrapping) Then
                result.Add(desc)
            End If
        Next desc

        Return result

    End Function

    ''' <summary>
    ''' Adds the wrapping question data.
    ''' </summary>
    ''' <param name="descriptions">The collection of description objects to which the question will be added.</param>
    ''' <param name="SourceWrapQuestionGroup">The source wrap question group.</param>
    ''' <param name="SourceWrapping">The source wrapping that owns the questions being added.</param>
    ''' <param name="WrapIndex">The index of the source wrapping in the AssemblyWindow (used to restrict the question based on where the wrapping occurs).</param>
    ''' <remarks>
    ''' <list type="bullet">
    ''' <item>Add Questions that are part of the source wrapping's parent question group.</item>
    ''' </list>
    ''' </remarks>
    Private Sub AddWrappingQuestionData( _
            ByVal descriptions As IEnumerable(Of Description), _
            ByVal SourceWrapQuestionGroup As QuestionGroup, _
            ByVal SourceWrapping As MIREVELWrapping, _
            ByVal WrapIndex As Integer)

        ' Filters once by the wrapping, then adds each question of the group to every remaining
        ' description.
        Dim applicableDescriptions As DescriptionList = _
            GetApplicableDescriptions(descriptions, SourceWrapping)

        If applicableDescriptions.Count > 0 Then
            ' Questions form the outer loop, so each description receives the group's questions in
            ' group order, interleaved with the other descriptions.
            For Each q As Question In SourceWrapQuestionGroup.Questions
                'Assumes everything is added flat.

                For Each desc In applicableDescriptions
                    ' Uses the AddQuestion form whose first arguments are the group and the
                    ' wrapping, with SegmentKeyType.Wrapping and WrapIndex as the segment key;
                    ' every call gets a new empty window stack, so no window context is attached,
                    ' and each question passes its own Visible flag.
                    desc.AddQuestion( _
                        SourceWrapQuestionGroup, _
                        SourceWrapping, _
                        SegmentKeyType.Wrapping, _
                        WrapIndex, _
                        Nothing, _
                        New Stack(Of KeyValuePair(Of AWindow, String))(), _
                        q, _
                        Nothing, _
                        q.Visible)
                Next desc

            Next q
        End If

    End Sub


#End Region

End Class
