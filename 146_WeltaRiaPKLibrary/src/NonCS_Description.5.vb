' Builds product descriptions for either a common item or a window group and writes the finished
' text back onto that object. Both entry points wrap the object in a DescriptionSource and let
' ModifyDescriptionSource adjust it. They then call GenerateDescriptionsFromSource, which defines
' the description list, fills it from windowsets, windows, wrappings and mulls, applies rules and
' prints it. While the list is being defined, DetermineLineItemDescription narrows the line item
' flag to a single description whenever a preferred candidate is marked. The private helpers read
' the current window state held in m_oCurrentWindow, m_iCurrentWindow and m_oDescriptionObject, so
' those fields must be set before the helpers are called.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.CommonStringFunctions
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia.Enumerations

Partial Public Class NonCS_Description
    Inherits WeltaRia.VSAPKLibrary

#Region "non PK module variables"

#End Region

#Region "Constants"

#Region "Target Types"
#End Region

#Region "Grille Questions"
#End Region

#Region "Description Names"
#End Region

#End Region

#Region "PrivateMethods"

    ''' <summary>
    ''' Looks up the named section and returns item zero of the segment whose UnitIndex equals
    ''' m_iCurrentWindow. It returns Nothing when the section does not exist or when no segment
    ''' matches. The loop never exits early, so if several segments match, the last one wins. A
    ''' matching segment must hold at least one item, because Items(0) is read without a check.
    ''' </summary>
    Private Function GetPartialDescriptionItemBySectionName(ByVal SectionName As String) As DescriptionItem

        Dim section As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(SectionName)
        Dim retDescriptionItem As DescriptionItem = Nothing


        If Not section Is Nothing Then
            For Each segment As DescriptionSegment In section.Segments
                If segment.UnitIndex = m_iCurrentWindow Then
                    retDescriptionItem = segment.Items(0)
                End If
            Next
        End If


        Return retDescriptionItem

    End Function

    ''' <summary>
    ''' Starts from True, so only a recognised TargetType whose target is actually found can return
    ''' False. An unknown TargetType, a missing group or a missing question leaves the result
    ''' visible. For example, a window question whose group name is not on the window returns True.
    ''' </summary>
    Private Function IsItemVisible(ByVal TargetType As String, ByVal QGName As String, _
                                    ByVal QuestionName As String) As Boolean

        Dim retVal As Boolean = True

        Select Case TargetType
            Case TARGET_TYPE_WINDOW_QUESTION
                ' QGName is read only in the window-question and wrapping-question cases; the
                ' other cases look the target up by QuestionName alone.
                Dim questiongroup As WeltaRia.QuestionGroup = m_oCurrentWindow.QuestionGroups(QGName)
                If Not questiongroup Is Nothing Then
                    Dim question As WeltaRia.Question = questiongroup.Questions(QuestionName)
                    If Not question Is Nothing Then
                        retVal = question.Visible
                    End If
                End If
            Case TARGET_TYPE_WINDOW_DIMENSION
                Dim dimension As WeltaRia.Dimension = Nothing
                ' FindDimension returns its result through the ByRef argument, so a failed lookup
                ' leaves dimension as Nothing and the default True stands.
                m_oCurrentWindow.FindDimension(QuestionName, dimension)
                If Not dimension Is Nothing Then
                    retVal = dimension.Visible
                End If
            Case TARGET_TYPE_LAYOUT_QUESTION
                Dim layoutQuestion As Question = m_oCurrentWindow.ParentWindowset.LayoutQuestions(QuestionName)
                If Not layoutQuestion Is Nothing Then
                    retVal = layoutQuestion.Visible
                End If
            Case TARGET_TYPE_WINDOWSET_DIMENSION
                Dim dimension As Dimension = m_oCurrentWindow.ParentWindowset.FindDimension(QuestionName)
                If Not dimension Is Nothing Then
                    retVal = dimension.Visible
                End If
            Case TARGET_TYPE_WRAPPING_QUESTION
                ' A window with no parent wrapping falls through with the default True.
                Dim wrapping As MIREVELWrapping = m_oCurrentWindow.ParentWrapping
                If Not wrapping Is Nothing Then
                    Dim questiongroup As WeltaRia.QuestionGroup = wrapping.QuestionGroups(QGName)
                    If Not questiongroup Is Nothing Then
                        Dim question As WeltaRia.Question = questiongroup.Questions(QuestionName)
                        If Not question Is Nothing Then
                            retVal = question.Visible
                        End If
                    End If
                End If
        End Select
        Return retVal
    End Function

    ''' <summary>
    ''' Produces a compact grille code for one glass, or an empty string when the division-type
    ''' question is missing or answered "None". For example, with wide 3 and high 2 both visible,
    ''' vertical bars containing the left-bars value and horizontal bars containing the top-bars
    ''' value, 2 radius bars and 4 visible spokes, the code is "3W2H LT2R4S". A non-normal spoke
    ''' configuration then adds a space and its answer text.
    ''' </summary>
    Private Function BuildGlassLayoutString(ByVal SourceGlass As WeltaRia.Glass) As String

        Dim divisionQuestion As WeltaRia.Question = SourceGlass.Questions(GRILLE_DIVISION_TYPE_QUESTION_NAME)
        Dim strDivLayout As New Text.StringBuilder

        If Not divisionQuestion Is Nothing AndAlso divisionQuestion.CurrentStringValue <> "None" Then

            'grille layout question
            Dim gridQuestion As WeltaRia.Question = Nothing
            gridQuestion = SourceGlass.Questions(GRILLE_QUESTION_NUMBER_WIDE)
            ' Each count is written only when its question exists and is visible; a hidden
            ' question contributes nothing, not even a zero.
            If Not gridQuestion Is Nothing AndAlso gridQuestion.Visible Then
                strDivLayout.Append(gridQuestion.CurrentFloatValue.ToString)
                strDivLayout.Append("W")
            End If
            gridQuestion = SourceGlass.Questions(GRILLE_QUESTION_NUMBER_HIGH)
            If Not gridQuestion Is Nothing AndAlso gridQuestion.Visible Then
                strDivLayout.Append(gridQuestion.CurrentFloatValue.ToString)
                strDivLayout.Append("H")
            End If

            ' The bar alignment letters are written only when both the vertical and the horizontal
            ' bar questions exist; if either is missing, both are skipped.
            Dim VerBarsQuestion As Question = SourceGlass.Questions(GRILLE_QUESTION_VERTICAL_BARS)
            If Not VerBarsQuestion Is Nothing Then

                Dim HorBarsQuestion As Question = SourceGlass.Questions(GRILLE_QUESTION_HORIZONTAL_BARS)
                If Not HorBarsQuestion Is Nothing Then

                    Dim strVertAlignment As String
                    Dim strHorzAlignment As String

                    ' Writes the separating space only when a W/H count was already written, so a
                    ' code with bars alone starts directly with a letter.
                    If Not strDivLayout.Length = 0 Then
                        strDivLayout.Append(" ")
                    End If

                    strVertAlignment = VerBarsQuestion.CurrentStringValue

                    ' The Contains checks are independent, so an answer matching several values
                    ' yields several letters; an answer containing both left and right gives "LR".
                    If strVertAlignment.Contains(GRILLE_QUESTION_VERT_BARS_LEFT_BARS) Then
                        strDivLayout.Append("L")
                    End If
                    If strVertAlignment.Contains(GRILLE_QUESTION_VERT_BARS_RIGHT_BARS) Then
                        strDivLayout.Append("R")
                    End If
                    ' "Center" is matched as a literal substring on both axes, so a centred
                    ' vertical and a centred horizontal answer each add their own "C".
                    If strVertAlignment.Contains("Center") Then
                        strDivLayout.Append("C")
                    End If

                    strHorzAlignment = HorBarsQuestion.CurrentStringValue

                    If strHorzAlignment.Contains(GRILLE_QUESTION_HORZ_BARS_TOP_BARS) Then
                        strDivLayout.Append("T")
                    End If
                    If strHorzAlignment.Contains(GRILLE_QUESTION_HORZ_BARS_BOTTOM_BARS) Then
                        strDivLayout.Append("B")
                    End If
                    If strHorzAlignment.Contains("Center") Then
                        strDivLayout.Append("C")
                    End If

                End If
            End If

            gridQuestion = SourceGlass.Questions(GRILLE_QUESTION_NUMBER_OF_RADIUS_BARS)
            If Not gridQuestion Is Nothing Then
                Dim num As Single = gridQuestion.CurrentFloatValue
                ' Radius bars also require a value above zero, unlike spokes, where a visible
                ' question with a zero value still writes "0S".
                If num > 0 AndAlso gridQuestion.Visible Then
                    strDivLayout.Append(num.ToString)
                    strDivLayout.Append("R")
                End If
            End If
            gridQuestion = SourceGlass.Questions(GRILLE_QUESTION_NUMBER_OF_SPOKES)
            If Not gridQuestion Is Nothing AndAlso gridQuestion.Visible Then
                strDivLayout.Append(gridQuestion.CurrentFloatValue.ToString)
                strDivLayout.Append("S")
            End If

            gridQuestion = SourceGlass.Questions(GRILLE_QUESTION_SPOKE_CONFIGURATION)
            ' CurrentAnswer must be set before CurrentStringValue is compared. The normal
            ' configuration adds nothing, and any other configuration is written as its full
            ' answer text after a space.
            If gridQuestion IsNot Nothing AndAlso gridQuestion.Visible AndAlso Not gridQuestion.CurrentAnswer Is Nothing Then
                If Not gridQuestion.CurrentStringValue = GRILLE_NORMAL_SPOKE_CONFIG_NAME Then
                    strDivLayout.Append(" ")
                    strDivLayout.Append(gridQuestion.CurrentStringValue)
                End If
            End If
        End If

        Return strDivLayout.ToString

    End Function

#End Region

#Region "Description Generation Methods"
    ''' <summary>
    ''' Writes the results into SourceCommon.ExtraFields. A full description adds one entry per
    ''' visible section, named "Description_" plus the description name, an underscore and the
    ''' section name, so description X with section Y gives "Description_X_Y". Every description,
    ''' full or not, then adds its complete text under its own name. Data access here is built from
    ''' the common item's LibraryObject rather than from this library.
    ''' </summary>
    Protected Overridable Sub GenerateDescriptionsFromCommon(SourceCommon As WeltaRia.MIREVELCommon)

        Dim descriptionSource As New DescriptionSource(SourceCommon)
        ' ModifyDescriptionSource runs before any description is defined, so overrides can change
        ' what the define and build steps see.
        ModifyDescriptionSource(descriptionSource, SourceCommon)
        GenerateDescriptionsFromSource(descriptionSource, New PKDataAccess(SourceCommon.LibraryObject))

        For Each description As Description In descriptionSource.GeneratedDescriptions

            If description.IsFullDescription Then
                For Each section As DescriptionSection In description.Sections
                    If section.Visible Then
                        ' Hidden sections are skipped, but their text still forms part of the
                        ' whole-description entry added next.
                        SourceCommon.ExtraFields.Add(New CommonLibrary.NameValue.clsNameValue("Description_" & description.Name & "_" & section.Name, section.Text))
                    End If
                Next
            End If

            SourceCommon.ExtraFields.Add(New CommonLibrary.NameValue.clsNameValue(description.Name, description.Text))

            If FenmeroTrace.Descriptions.TraceInfo Then
                FenmeroTrace.WriteLineIf(True, description.Name, "GenerateDescriptionsFromCommon")
            End If
            ' ShortDescription is overwritten by each line-item description in list order. When
            ' DetermineLineItemDescription leaves several flagged, the last one in the list is the
            ' value that remains.
            If description.IsLineItemDescription Then
                ' Some objects expect the line item description in ShortDescription...
                SourceCommon.ShortDescription = description.Text
            End If

        Next

    End Sub

    ''' <summary>
    ''' Stores each description through SetNameValueSafe into ReportValues and then takes
    ''' ShortDescription from the first report value. That first entry is whatever sits at index
    ''' zero, which is not necessarily the line item description. With no report values at all,
    ''' ShortDescription becomes empty.
    ''' </summary>
    Public Overridable Sub GenerateDescriptionsFromWindowGroup(ByVal sourceWindowGroup As WeltaRia.AWindowGroup)

        Dim descriptionSource As New DescriptionSource(sourceWindowGroup)
        ModifyDescriptionSource(descriptionSource, sourceWindowGroup)
        ' The data access object is built from this library instance, whereas the common-item path
        ' uses the item's own LibraryObject.
        GenerateDescriptionsFromSource(descriptionSource, New PKDataAccess(Me))

        For Each description As Description In descriptionSource.GeneratedDescriptions
            SetNameValueSafe(sourceWindowGroup.ReportValues, description.Name, description.Text)
        Next

        If sourceWindowGroup.ReportValues.Count > 0 Then
            sourceWindowGroup.ShortDescription = sourceWindowGroup.ReportValues(0).Value
        Else
            sourceWindowGroup.ShortDescription = String.Empty
        End If

    End Sub

    ''' <summary>
    ''' Runs three phases in a fixed order: build fills in the values, modify applies rules to those
    ''' values, and print produces the text. Moving the rules ahead of build would leave them
    ''' nothing to act on. When no description is defined, none of the phases run.
    ''' </summary>
    Protected Sub GenerateDescriptionsFromSource(ByVal Source As DescriptionSource, ByVal DescDataAccess As PKDataAccess)

        Dim allDescriptions As DescriptionList = DefineDescriptions(Source, DescDataAccess)

        If allDescriptions.Count > 0 Then

            ' Populate values.
            BuildDescriptions(allDescriptions, Source)

            ' Verbose tracing dumps the list once after building and once after the rules run, so
            ' the effect of the rules can be compared.
            If FenmeroTrace.Descriptions.TraceVerbose Then
                allDescriptions.TraceDebugInfo()
            ElseIf "" <> String.Empty Then
                PrintDebugInfo(allDescriptions, "")
            End If

            ' Apply rules.
            ModifyDescriptions(allDescriptions, Source)

            If FenmeroTrace.Descriptions.TraceVerbose Then
                allDescriptions.TraceDebugInfo()
            ElseIf "" <> String.Empty Then
                PrintDebugInfo(allDescriptions, "")
            End If

            ' Print values.
            PrintDescriptions(allDescriptions, Source)

        End If

    End Sub

    ''' <summary>
    ''' Assigning to the function name sets the return value early; because the list is a reference,
    ''' the items added afterwards and the line-item marking are part of what is returned.
    ''' </summary>
    Private Function DefineDescriptions(ByVal source As DescriptionSource, _
                                        ByVal descDataAccess As PKDataAccess) As DescriptionList
        Dim descriptions As New DescriptionList
        DefineDescriptions = descriptions

        For Each attributeDescription As Description In DefineAttributeTableDescriptions(source, descDataAccess)
            descriptions.Add(attributeDescription)
        Next

        If FenmeroTrace.Descriptions.TraceInfo Then
            FenmeroTrace.WriteLineIf(True, String.Format("{0} Descriptions Created:", source.SourceType), "DefineDescriptions")
            descriptions.ToList.ForEach( _
                Sub(descrip As Description)
                    FenmeroTrace.WriteLineIf(FenmeroTrace.Descriptions.TraceInfo, descrip.ToDebugString(), "DefineDescriptions")
                End Sub)
        End If

        ' Determine which description will print on the line item, when needed.
        DetermineLineItemDescription(descriptions, source.SourceType)

    End Function

    ''' <summary>
    ''' Leaves a single marked line item description where possible. With exactly one marked,
    ''' nothing changes. With none, the standard description is marked if present; otherwise only a
    ''' warning is traced. With several, the preferred description is the standard one, then
    ''' AccessoryDescriptionName, then "WrappingMullDescription", and every other flag is cleared.
    ''' If none of those three is marked, all flags stay and a warning is traced.
    ''' </summary>
    Private Sub DetermineLineItemDescription(ByVal allDescriptions As DescriptionList, ByVal sourceType As DescriptionSourceType)

        ' The query is deferred, so each use of marked re-filters against the current flags rather
        ' than a snapshot.
        Dim marked = From d As Description In allDescriptions _
                     Where d.IsLineItemDescription

        Select Case marked.Count

            Case 1
                ' That's what we're looking for - strollin' along.
            Case 0
                ' Mark the standard description...
                If allDescriptions.ContainsKey(STANDARD_DESCRIPTION_NAME) Then
                    allDescriptions(STANDARD_DESCRIPTION_NAME).IsLineItemDescription = True
                    FenmeroTrace.WriteLineIf(FenmeroTrace.Descriptions.TraceInfo, _
                                      "{0} Description: Standard description <{1}> was marked as the line item description.", _
                                      {sourceType.ToString, allDescriptions(STANDARD_DESCRIPTION_NAME).ToDebugString}, _
                                      "DetermineLineItemDescription")
                Else
                    ' Assume that a line item description is not required for this source object type (like a roof).
                    FenmeroTrace.WriteLineIf(FenmeroTrace.Descriptions.TraceWarning, _
                                      "{0} Description: No descriptions marked as the line item description. Adjust build to define a line item description.", _
                                      {sourceType.ToString}, _
                                      "DetermineLineItemDescription")
                End If
            Case Else
                ' Now, anything over one should include the standard description in this step.


                ' Start with a short list of "uber-descriptions" - ones that should be incorporated into line item description if marked.
                Dim lineItemDescription = (From d As Description In marked _
                                          Where d.Name = STANDARD_DESCRIPTION_NAME).SingleOrDefault

                If lineItemDescription Is Nothing Then

                    lineItemDescription = (From d As Description In marked _
                                        Where d.Name = AccessoryDescriptionName).SingleOrDefault

                End If

                If lineItemDescription Is Nothing Then
                    lineItemDescription = (From d As Description In marked _
                            Where d.Name = "WrappingMullDescription").SingleOrDefault

                End If
                If Not lineItemDescription Is Nothing Then

                    For Each description As Description In marked
                        ' The comparison is by reference, so only the chosen instance keeps its
                        ' flag, even when another description carries the same name.
                        If Not description Is lineItemDescription Then
                            description.IsLineItemDescription = False
                            FenmeroTrace.WriteLineIf(FenmeroTrace.Descriptions.TraceInfo, _
                                              "{0} Description: The line item description flag was removed from <{1}>.", _
                                              {sourceType.ToString, description.ToDebugString}, _
                                              "DetermineLineItemDescription")
                        End If
                    Next

                Else
                    ' This never should have been allowed as part of the build / rules system.

                    FenmeroTrace.WriteLineIf(FenmeroTrace.Descriptions.TraceWarning, _
                                      "{0} Description: Multiple descriptions marked as the line item description. The line item description may be unreliable.", _
                                      {sourceType.ToString}, _
                                      "DetermineLineItemDescription")
                    If FenmeroTrace.Descriptions.TraceInfo Then
                        FenmeroTrace.WriteLineIf(True, _
                                        "{0} Description: Descriptions flagged with IsLineItemDescription:", _
                                        {sourceType.ToString}, _
                                        "DetermineLineItemDescription")
                        For Each description As Description In marked
                            FenmeroTrace.WriteLineIf(True, _
                                              description.ToDebugString, _
                                              "DetermineLineItemDescription")
                        Next
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Creates the standard description from four integer settings, then adds the extra
    ''' descriptions it names. For a window group source, all four settings are emptied, so the
    ''' first TryParse fails and the returned list is empty. GenerateDescriptionsFromSource then
    ''' skips every later phase.
    ''' </summary>
    Private Function DefineAttributeTableDescriptions(ByVal Source As DescriptionSource, _
                                                        ByVal DescDataAccess As PKDataAccess) As List(Of Description)
        Dim DescriptionList As New List(Of Description)
        ' Description delimiters.
        Const NON_REFERENCED_DELIMITER As String = "12"
        Const NON_REFERENCED_GLUE As String = "13"
        Const ROOF_ACCESSORY_GLUE As String = "14"
        Const ACCESSORY_GLUE As String = "-1"

        Dim strNonReferencedDelimiter As String = NON_REFERENCED_DELIMITER
        Dim strNonReferencedGlue As String = NON_REFERENCED_GLUE
        Dim strRoofAccessoryGlue As String = ROOF_ACCESSORY_GLUE
        Dim strAccessoryGlue As String = ACCESSORY_GLUE

        If Source.SourceType = DescriptionSourceType.Windowgroup Then

            strNonReferencedDelimiter = ""
            strNonReferencedGlue = ""
            strRoofAccessoryGlue = ""
            strAccessoryGlue = ""

        End If

        ' Go ahead and create the description where possible. 
        Dim intNonReferencedDelimiter As Integer
        Dim intNonReferencedGlue As Integer
        Dim intRoofAccessoryGlue As Integer
        Dim intAccessoryGlue As Integer

        ' The delimiter must parse and be greater than zero, while the other three values only
        ' need to parse, so "-1" is accepted. AndAlso stops at the first failure.
        If Integer.TryParse(strNonReferencedDelimiter, intNonReferencedDelimiter) AndAlso intNonReferencedDelimiter > 0 AndAlso _
            Integer.TryParse(strNonReferencedGlue, intNonReferencedGlue) AndAlso _
            Integer.TryParse(strRoofAccessoryGlue, intRoofAccessoryGlue) AndAlso _
            Integer.TryParse(strAccessoryGlue, intAccessoryGlue) Then

            Dim newDescription As New Description(STANDARD_DESCRIPTION_NAME, intNonReferencedDelimiter, _
                                                  intNonReferencedGlue, intRoofAccessoryGlue, _
                                                  intAccessoryGlue, DescDataAccess)
                SetRestrictedUnits(newDescription, Source)
                DescriptionList.Add(newDescription)

            ' The standard description supplies candidate names with their settings, and
            ' GetOtherDescriptionsToCreate chooses among them. A returned name the standard did
            ' not offer is ignored.
            Dim otherDescriptionList As Dictionary(Of String, Dictionary(Of Integer, Integer)) = newDescription.GetOtherDescriptionsToCreate
            For Each otherDescriptionName As String In GetOtherDescriptionsToCreate(Source, otherDescriptionList.Keys.ToList)
                If otherDescriptionList.Keys.Contains(otherDescriptionName) Then
                    Dim otherDescription As NonCS_Description.Description
                    ' The inner dictionary is indexed by key, so (0) through (3) read keys 0 to 3
                    ' rather than positions. Four entries select the four-setting constructor, two
                    ' entries select the two-setting one, and any other count skips the name.
                    If otherDescriptionList(otherDescriptionName).Count = 4 Then
                        otherDescription = New Description(otherDescriptionName, otherDescriptionList(otherDescriptionName)(0), otherDescriptionList(otherDescriptionName)(1), _
                                                                otherDescriptionList(otherDescriptionName)(2), otherDescriptionList(otherDescriptionName)(3), DescDataAccess)
                    ElseIf otherDescriptionList(otherDescriptionName).Count = 2 Then
                        otherDescription = New Description(otherDescriptionName, otherDescriptionList(otherDescriptionName)(0), otherDescriptionList(otherDescriptionName)(1), DescDataAccess)
                    Else
                        Continue For
                    End If

                    SetRestrictedUnits(otherDescription, Source)
                    DescriptionList.Add(otherDescription)
                End If
            Next

        End If

        Return DescriptionList

    End Function

    ''' <summary>
    ''' Splits the list on IsRulesBased: table-driven descriptions are filled first, then the
    ''' rules-based ones. Both queries are deferred and evaluated when the build methods enumerate
    ''' them.
    ''' </summary>
    Private Sub BuildDescriptions(ByVal Descriptions As DescriptionList, ByVal Source As DescriptionSource)

        BuildAttributeDescriptions(From descr As Description In Descriptions Where Not IsCustomDescription(descr), Source)

        ' Now we'll build any desccription-specific descriptions.
        BuildDescriptionsFromRules(From descr As Description In Descriptions Where IsCustomDescription(descr), Source)

    End Sub


    ''' <summary>
    ''' A custom description is built from its template's rules; the others from the attribute tables.
    ''' </summary>
    Private Function IsCustomDescription(ByVal descr As Description) As Boolean
        Return descr.IsRulesBased
    End Function

    ''' <summary>
    ''' Feeds every description from each part of the source in turn: windowsets, the window group,
    ''' windows, wrappings and mulls, then static text. Each part receives a 1-based number, so the
    ''' first windowset, window, wrapping or mull is numbered 1.
    ''' </summary>
    Private Sub BuildAttributeDescriptions(ByVal descriptions As IEnumerable(Of Description), ByVal Source As DescriptionSource)

        ' WindowSet information.
        ' for each windowset
        For intWindowsetindex As Int32 = 0 To Source.Windowsets.Count - 1
            Dim currentWindowset As WeltaRia.AWindowset = Source.Windowsets(intWindowsetindex)
            Dim WindowsetNumber As Int32 = intWindowsetindex + 1

            AddProductData(descriptions, currentWindowset, WindowsetNumber, Source)
            AddWindowsetDimensionData(descriptions, currentWindowset, WindowsetNumber)
        Next


        'ROOF LAYOUT IS THE ONLY WINDOWGROUP LEVEL DESC LEFT
        AddWindowGroupDimensionData(descriptions, Source)

        For InitIndex As Int32 = 0 To Source.Windows.Count - 1
            Dim window As WeltaRia.AWindow = Source.Windows(InitIndex)
            Dim WindowNumber As Int32 = InitIndex + 1

            ' A new empty stack is passed to each call, so no nesting state carries over between
            ' windows or between the dimension pass and the question pass.
            AddWindowDimensionData(descriptions, window, WindowNumber, New Stack(Of KeyValuePair(Of WeltaRia.AWindow, String)))

            AddWindowQuestionData(descriptions, window, WindowNumber, New Stack(Of KeyValuePair(Of WeltaRia.AWindow, String)))

            AddGrilleData(descriptions, window, WindowNumber)

        Next


        For index As Integer = 0 To Source.Wrappings.Count - 1
            Dim wrapping As MIREVELWrapping = Source.Wrappings(index)
            For Each questiongroup As QuestionGroup In wrapping.QuestionGroups
                ' Wrapping data is added once per question group, and every group of the same
                ' wrapping shares that wrapping's number.
                AddWrappingQuestionData(descriptions, questiongroup, wrapping, index + 1)
            Next
        Next


        For index As Integer = 0 To Source.Mulls.Count - 1
            Dim mull As Mull = Source.Mulls(index)

            AddMullData(descriptions, mull, index + 1)
        Next

        'Descriptions made without the benefit of question and attribute data.
        AddStaticText(descriptions)

        ' Runs after all data is in. For every description that is not a full description, each
        ' section's LineFeedsBetweenSegments is set to zero so its segments run together. Full
        ' descriptions keep their own spacing, since their sections are also exported separately.
        For Each d As Description In descriptions
            If Not d.IsFullDescription Then
                ' remove line feeds, since we don't use sections, by by default Lex Pac is being done by section.
                For Each section As DescriptionSection In d.Sections
                    section.LineFeedsBetweenSegments = 0
                Next

            End If
        Next

    End Sub

#End Region

End Class
