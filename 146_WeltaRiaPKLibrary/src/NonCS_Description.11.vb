' Applies conditional formatting rules from a description's condition table to its sections and
' items, and finds items through colon-separated lookup strings. ApplyConditionalFormatting first
' splits the rows taken from ConditionTable into named condition groups and action rows. Each
' action row names a section, or a section and item, through its Attr2 value. The row is gated
' either by a named group, whose rows must all pass through CheckConditionForSection or
' CheckConditionForSegment, or by a literal TRUE. It then goes to one of the two ApplyAction
' overloads, which change a single display property or hand off to CustomAction.
Imports WeltaRia.Interface
Imports PKDataAccess
Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region "Description.vb"

#Region "Constants"

#End Region


#Region "Functions"

    ''' <summary>
    ''' Parses LookupValue on ":" with empty parts dropped, so "A::B" gives two values; LookupValue
    ''' must not be Nothing. Three values "Frame:Color:RED" search only section "Frame - Color" for
    ''' items named "Color" whose ValueID is "RED". One value returns every item with that name in
    ''' every section. Zero or more than three values return an empty list.
    ''' </summary>
    Private Function GetItemsByLookupValue(ByVal SourceDescription As Description, ByVal LookupValue As String) As List(Of DescriptionItem)
        Dim Items As New List(Of DescriptionItem)
        Dim Values() As String = LookupValue.Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
        Dim numValues As Integer = Values.Length
        If numValues = 3 Then
            Dim ItemName As String = Values(1)
            Dim SectionName As String = Values(0) & " - " & ItemName
            Dim ValueID As String = Values(2)
            Dim Section As DescriptionSection = SourceDescription.Sections.GetSectionByName(SectionName)
            If Section IsNot Nothing Then
                For Each Item As DescriptionItem In Section.Segments.GetItemsByName(ItemName)
                    If Item.ValueID = ValueID Then
                        Items.Add(Item)
                    End If
                Next
            End If
        ElseIf numValues = 2 Then
            Dim First As String = Values(0)
            Dim Second As String = Values(1)
            ' Two values are read one of two ways. "Frame:Color" first looks for section "Frame -
            ' Color"; if it exists, its items named "Color" are returned with no ValueID test.
            Dim Sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(First + " - " + Second)
            If Sec IsNot Nothing Then '//There is a section by the given name
                Items = Sec.Segments.GetItemsByName(Second)
            Else
                ' With no such section, the same pair is read as item name plus ValueID: items
                ' named "Frame" whose ValueID is "Color", from any section.
                For Each CurSection As DescriptionSection In SourceDescription.Sections
                    For Each Item As DescriptionItem In CurSection.Segments.GetItemsByName(First)
                        If Item.ValueID = Second Then
                            Items.Add(Item)
                        End If
                    Next
                Next
            End If
        ElseIf numValues = 1 Then
            For Each CurSection As DescriptionSection In SourceDescription.Sections
                For Each Item As DescriptionItem In CurSection.Segments.GetItemsByName(Values(0))
                    Items.Add(Item)
                Next
            Next
        End If
        Return Items

    End Function

    ''' <summary>
    ''' This overload compares the item's ValueDisplay, not its ValueID, and searches only the section
    ''' "LookupSection - ItemName".
    ''' </summary>
    Private Function GetItemsByLookupValue(ByVal SourceDescription As Description, ByVal LookupSection As String, ByVal LookupItem As String) As List(Of DescriptionItem)
        Dim Items As New List(Of DescriptionItem)
        ' Two parts give the item name and the display value to match; more than two parts leave
        ' ItemName empty, so an empty list is returned.
        Dim Values() As String = LookupItem.Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
        Dim ItemName As String = String.Empty
        Dim ItemValue As String = String.Empty
        If Values.Length = 2 Then
            ItemName = Values(0)
            ItemValue = Values(1)
        ElseIf Values.Length = 1 Then
            ' With no ":value" part, ItemValue stays empty, so only items whose ValueDisplay is empty
            ' match.
            ItemName = Values(0)
        End If
        If ItemName <> String.Empty Then
            Dim Section As DescriptionSection = SourceDescription.Sections.GetSectionByName(LookupSection & " - " & ItemName)
            If Section IsNot Nothing Then
                For Each Item As DescriptionItem In (From fItem As DescriptionItem In Section.Segments.GetItemsByName(ItemName) Where fItem.ValueDisplay = ItemValue Select fItem)
                    Items.Add(Item)
                Next
            End If
        End If
        Return Items
    End Function

    ''' <summary>
    ''' Both passes work on the list returned by ConditionTable. The first pass collects condition
    ''' groups. The second pass evaluates every remaining row as an action, so the group rows must
    ''' be removed before it starts.
    ''' </summary>
    Private Sub ApplyConditionalFormatting(ByVal SourceDescription As Description, ByVal Source As DescriptionSource)

        Dim ConditionalFormatRows As New List(Of AttributeRecord)
        Dim ConditionDictionary As New Dictionary(Of String, List(Of AttributeRecord))

        Dim ConditionRows As List(Of AttributeRecord) = SourceDescription.ConditionTable
        ' Rows whose action name starts with, but is not exactly, CUSTOMACTION are not actions but
        ' named condition groups, keyed by the full Attr1 text; other rows refer to a group by that
        ' exact name in Attr3.
        For Each Row As AttributeRecord In (From tRow As AttributeRecord In ConditionRows Where tRow.Attr1 IsNot Nothing AndAlso tRow.Attr1.StartsWith(TABLE_ACTION_CUSTOM_ACTION) AndAlso tRow.Attr1 <> TABLE_ACTION_CUSTOM_ACTION)
            ConditionalFormatRows.Add(Row)
            ' Several rows can share one group name; they all go into the same list and are later
            ' combined with AND.
            If Not ConditionDictionary.ContainsKey(Row.Attr1) Then ConditionDictionary.Add(Row.Attr1, New List(Of AttributeRecord))
            ConditionDictionary(Row.Attr1).Add(Row)
        Next
        '---Removing all action type + conditions from Conditiontable
        '---Now left with only Condition type + value in the condition table
        For Each item In ConditionalFormatRows
            ' Removal runs in a separate loop because the query above enumerates ConditionRows
            ' lazily, and removing from the list during that enumeration would raise
            ' InvalidOperationException.
            ConditionRows.Remove(item)
        Next

        For Each cRow As AttributeRecord In ConditionRows
            ' Attr2 holds the target: "Section" for a section-level action, or "Section|Item" for
            ' an item-level action. Any other part count skips the row. Attr2 and Attr3 must not
            ' be Nothing on the remaining rows, since they are split and used as dictionary keys.
            Dim ActionLookupInfo() As String = cRow.Attr2.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            If ActionLookupInfo.Length = 1 Then
                Dim SectionName As String = ActionLookupInfo(0)
                Dim Section As DescriptionSection = SourceDescription.Sections.GetSectionByName(SectionName)
                If Section IsNot Nothing Then
                    Dim ShouldUpdateSection As Boolean = True
                    ' When Attr3 names a group, every row in that group must pass, and checking
                    ' stops at the first failure. Otherwise Attr3 itself acts as the condition:
                    ' only "TRUE", in any case, lets the action run. For example "true" applies
                    ' and "yes" does not.
                    If ConditionDictionary.ContainsKey(cRow.Attr3) Then
                        For Each aRow As AttributeRecord In ConditionDictionary(cRow.Attr3)
                            If Not CheckConditionForSection(aRow, Source, Section, SourceDescription) Then
                                ShouldUpdateSection = False
                                Exit For
                            End If
                        Next
                    Else
                        If cRow.Attr3.ToUpper() <> "TRUE" Then
                            ShouldUpdateSection = False
                        End If
                    End If
                    If ShouldUpdateSection Then
                        ApplyAction(Section, cRow.Attr1, cRow.AttrValue, SourceDescription, Source)
                    End If
                End If
            ElseIf ActionLookupInfo.Length = 2 Then
                Dim SectionName As String = ActionLookupInfo(0)
                Dim ItemName As String = ActionLookupInfo(1)
                Dim Section As DescriptionSection = SourceDescription.Sections.GetSectionByName(SectionName)
                If Section IsNot Nothing Then
                    ' Conditions are checked once per segment, so the same row can change the
                    ' matching item in some segments and leave it alone in others.
                    Dim LookupSegments As Dictionary(Of DescriptionSegment, DescriptionItem) = Section.Segments.GetSegItemsByItemName(ItemName)
                    For Each LookupItem As KeyValuePair(Of DescriptionSegment, DescriptionItem) In LookupSegments
                        Dim ShouldApplyAction As Boolean = True
                        If ConditionDictionary.ContainsKey(cRow.Attr3) Then
                            For Each aRow As AttributeRecord In ConditionDictionary(cRow.Attr3)
                                If Not CheckConditionForSegment(aRow, Source, LookupItem.Key, Section, SourceDescription) Then
                                    ShouldApplyAction = False
                                    Exit For
                                End If
                            Next
                        Else
                            If cRow.Attr3.ToUpper() <> "TRUE" Then
                                ShouldApplyAction = False
                            End If
                        End If
                        If ShouldApplyAction Then
                            ' Passes the item paired with the segment that passed, not the segment
                            ' itself.
                            ApplyAction(LookupItem.Value, Section, cRow.Attr1, cRow.AttrValue, SourceDescription, Source)
                        End If
                    Next
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Sets one item property chosen by ActionName, compared in upper case. For the boolean actions
    ''' only "TRUE" or "FALSE", in any case, changes the property; any other value leaves it as it
    ''' was. An ActionName that matches no case does nothing.
    ''' </summary>
    Private Sub ApplyAction(ByVal SourceItem As DescriptionItem, ByVal SourceSection As DescriptionSection, ByVal ActionName As String, ByVal ActionValue As String, ByVal SourceDescription As Description, ByVal Source As DescriptionSource)
        Select Case ActionName.ToUpper
            Case TABLE_ACTION_VISIBLE
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceItem.Visible = True
                ElseIf ActionValue = "FALSE" Then
                    SourceItem.Visible = False
                End If
            Case TABLE_ACTION_KEY_DISPLAY
                SourceItem.KeyDisplay = ActionValue
            Case TABLE_ACTION_VALUE_DISPLAY
                SourceItem.ValueDisplay = ActionValue
            Case TABLE_ACTION_KEY_VALUE_DISPLAY
                ' Needs exactly one "=": "Size = Large" sets KeyDisplay "Size" and ValueDisplay
                ' "Large" after trimming, while "a=b=c" or a value with no "=" is ignored.
                Dim parts() As String = ActionValue.Split("="c)
                If parts.Length = 2 Then
                    Dim Key As String = parts(0)
                    Dim Value As String = parts(1)
                    SourceItem.KeyDisplay = Key.Trim
                    SourceItem.ValueDisplay = Value.Trim
                End If
            Case "ORDER"
                Dim orderVal As Integer
                ' A value that does not parse as an integer leaves Order unchanged; the same holds
                ' for RoundingTolerance below with Single.
                If Integer.TryParse(ActionValue, orderVal) Then
                    SourceItem.Order = orderVal
                End If
            Case TABLE_ACTION_KEY_PREFIX
                SourceItem.KeyPrefix = ActionValue
            Case TABLE_ACTION_KEY_SUFFIX
                SourceItem.KeySuffix = ActionValue
            Case TABLE_ACTION_VALUE_PREFIX
                SourceItem.ValuePrefix = ActionValue
            Case TABLE_ACTION_VALUE_SUFFIX
                SourceItem.ValueSuffix = ActionValue
            Case "ITEMPREFIX"
                SourceItem.ItemPrefix = ActionValue
            Case "ITEMSUFFIX"
                SourceItem.ItemSuffix = ActionValue
            Case TABLE_ACTION_DISPLAY_TYPE
                ' Display type values that match none of the three formats leave DisplayType
                ' unchanged.
                Select Case ActionValue.ToUpper
                    Case DISPLAY_FORMAT_KEY_ONLY
                        SourceItem.DisplayType = ItemDisplayType.KeyOnly
                    Case DISPLAY_FORMAT_VALUE_ONLY
                        SourceItem.DisplayType = ItemDisplayType.ValueOnly
                    Case DISPLAY_FORMAT_KEY_AND_VALUE
                        SourceItem.DisplayType = ItemDisplayType.KeyAndValue
                End Select
            Case "DELIMITER" '--Delimeter
                SourceItem.Delimeter = ActionValue
            Case TABLE_ACTION_END_OF_LINE
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceItem.EndOfLine = True
                ElseIf ActionValue = "FALSE" Then
                    SourceItem.EndOfLine = False
                End If
            Case TABLE_ACTION_SHOW_BLANK_VALUE
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceItem.ShowBlankValue = True
                ElseIf ActionValue = "FALSE" Then
                    SourceItem.ShowBlankValue = False
                End If
            Case "REPORTASDECIMAL"
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceItem.ReportAsDecimal = True
                ElseIf ActionValue = "FALSE" Then
                    SourceItem.ReportAsDecimal = False
                End If
            Case "ROUNDVALUES"
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceItem.RoundValues = True
                ElseIf ActionValue = "FALSE" Then
                    SourceItem.RoundValues = False
                End If
            Case "ROUNDINGTOLERANCE"
                Dim tol As Single
                If Single.TryParse(ActionValue, tol) Then
                    SourceItem.RoundingTolerance = tol
                End If
            Case TABLE_ACTION_CONVERT_PARSABLE_TO_FRACTION
                ' ActionValue is not used here; the conversion works only from the section and
                ' item.
                ConvertParsableItemToFraction(SourceSection, SourceItem)
            Case TABLE_ACTION_CUSTOM_ACTION
                ' ActionValue names the custom action, and the context object carries the
                ' description, source, section and item so the handler can reach all of them.
                Dim cap As New CustomDescriptionActionParam(SourceDescription, Source, SourceSection, SourceItem)
                CustomAction(ActionValue, cap)
        End Select
    End Sub

    ''' <summary>
    ''' Section-level counterpart of the item overload: same upper-case name matching and same
    ''' TRUE/FALSE rule, but it sets section properties and has no item to pass on.
    ''' </summary>
    Private Sub ApplyAction(ByVal SourceSection As DescriptionSection, ByVal ActionName As String, ByVal ActionValue As String, ByVal SourceDescription As Description, ByVal Source As DescriptionSource)
        Select Case ActionName.ToUpper
            Case TABLE_ACTION_VISIBLE
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceSection.Visible = True
                ElseIf ActionValue = "FALSE" Then
                    SourceSection.Visible = False
                End If
            Case TABLE_ACTION_HEADER_VISIBLE
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceSection.HeaderVisible = True
                ElseIf ActionValue = "FALSE" Then
                    SourceSection.HeaderVisible = False
                End If
            Case TABLE_ACTION_HEADER_TEXT
                SourceSection.HeaderText = ActionValue
            Case TABLE_ACTION_HEADER_CHARACTERS
                SourceSection.HeaderCharacters = ActionValue
            Case "ORDER"
                Dim orderVal As Integer
                If Integer.TryParse(ActionValue, orderVal) Then
                    SourceSection.Order = orderVal
                End If
            Case TABLE_ACTION_COMBINE_DUPLICATE_SEGMENTS
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceSection.CombineDuplicateSegments = True
                ElseIf ActionValue = "FALSE" Then
                    SourceSection.CombineDuplicateSegments = False
                End If
            Case TABLE_ACTION_SHOW_PREFIX_ON_SINGLE_SEGMENT
                ActionValue = ActionValue.ToUpper
                If ActionValue = "TRUE" Then
                    SourceSection.ShowPrefixOnSingleSegment = True
                ElseIf ActionValue = "FALSE" Then
                    SourceSection.ShowPrefixOnSingleSegment = False
                End If
            Case TABLE_ACTION_LINE_FEEDS_BETWEEN_SEGMENTS
                Dim lf As Integer
                ' A value that does not parse as an integer leaves LineFeedsBetweenSegments
                ' unchanged.
                If Integer.TryParse(ActionValue, lf) Then
                    SourceSection.LineFeedsBetweenSegments = lf
                End If
            Case TABLE_ACTION_SEGMENT_PREFIX
                SourceSection.SegmentPrefix = ActionValue
            Case TABLE_ACTION_TOKEN_REPLACEMENT
                ' Expects "Token:Replacement". Empty parts are dropped, so "A:" gives one part and
                ' is ignored, and "A:B:C" is ignored too. A token that already exists has its
                ' replacement overwritten, not duplicated.
                Dim parts() As String = ActionValue.Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)
                If parts.Length = 2 Then
                    Dim Key As String = parts(0)
                    Dim Value As String = parts(1)
                    Dim Replacements As Dictionary(Of String, String) = SourceSection.TokenReplacements
                    If Replacements.ContainsKey(Key) Then
                        Replacements(Key) = Value
                    Else
                        Replacements.Add(Key, Value)
                    End If
                End If
            Case TABLE_ACTION_CUSTOM_ACTION
                ' Nothing is passed for the item because this action targets the whole section.
                Dim cap As New CustomDescriptionActionParam(SourceDescription, Source, SourceSection, Nothing)
                CustomAction(ActionValue, cap)
        End Select
    End Sub


#End Region

#End Region

    ''' <summary>
    ''' Evaluates one row of a condition group against a single segment. Attr2 holds one or two
    ''' condition types separated by "|". The first type is tested against Attr3 and the second
    ''' against AttrValue, so "A|B" needs both to pass. Any other part count leaves both pairs at
    ''' their empty defaults.
    ''' </summary>
    Private Function CheckConditionForSegment(ByVal ConditionRow As AttributeRecord, ByVal Source As DescriptionSource, ByVal SourceSegment As DescriptionSegment, ByVal SourceSection As DescriptionSection, ByVal CurDescription As Description) As Boolean
        ' Starts as True, so a type that matches no case below counts as passing.
        Dim Result As Boolean = True
        Dim ConditionInfoAll() As String = ConditionRow.Attr2.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        Dim ConditionData1 As New KeyValuePair(Of String, String)(String.Empty, String.Empty)
        Dim ConditionData2 As New KeyValuePair(Of String, String)(String.Empty, String.Empty)
        If ConditionInfoAll.Length = 1 Then
            ' Types are upper-cased before matching; the values in Attr3 and AttrValue are passed
            ' through as written.
            ConditionData1 = New KeyValuePair(Of String, String)(ConditionInfoAll(0).ToUpper, ConditionRow.Attr3)
        ElseIf ConditionInfoAll.Length = 2 Then
            ConditionData1 = New KeyValuePair(Of String, String)(ConditionInfoAll(0).ToUpper, ConditionRow.Attr3)
            ConditionData2 = New KeyValuePair(Of String, String)(ConditionInfoAll(1).ToUpper, ConditionRow.AttrValue)
        End If

        For Each ConditionData As KeyValuePair(Of String, String) In {ConditionData1, ConditionData2}
            ' Once a check fails, the remaining pair is skipped and False is returned.
            If Result Then
                Select Case ConditionData.Key
                    ' The condition type decides which level of the source the check reads.
                    ' Window, windowset, wrapping, glass and mull checks each take the segment,
                    ' the source, the type and the expected value.
                    Case TABLE_CONDITION_TYPE_WINDOW_PRODUCT_INFO, TABLE_CONDITION_TYPE_WINDOW_DIMENSION_INFO, TABLE_CONDITION_TYPE_WINDOW_QUESTION_INFO, TABLE_CONDITION_TYPE_GRILLE_INFO
                        Result = WindowLevelCheck(SourceSegment, Source, ConditionData.Key, ConditionData.Value)
                    Case TABLE_CONDITION_TYPE_WINDOWSET_PRODUCT_INFO, TABLE_CONDITION_TYPE_WINDOWSET_DIMENSION_INFO
                        Result = WindowsetLevelCheck(SourceSegment, Source, ConditionData.Key, ConditionData.Value)
                    Case TABLE_CONDITION_TYPE_WRAPPING_QUESTION_INFO
                        Result = WrappingLevelCheck(SourceSegment, Source, ConditionData.Key, ConditionData.Value)
                    Case TABLE_CONDITION_TYPE_GRILLE_QUESTION
                        Result = GlassLevelCheck(SourceSegment, Source, ConditionData.Key, ConditionData.Value)
                    Case TABLE_CONDITION_TYPE_MULL_INFO
                        Result = MullLevelCheck(SourceSegment, Source, ConditionData.Key, ConditionData.Value)
                    Case TABLE_CONDITION_TYPE_CUSTOM_CONDITION
                        ' Custom conditions get the description, source, section and segment, with
                        ' the row's value naming the custom condition to run.
                        Dim cap As New CustomDescriptionConditionParam(CurDescription, Source, SourceSection, SourceSegment)
                        Result = CustomCondition(ConditionData.Value, cap)
                End Select
            End If
        Next

        Return Result
    End Function

End Class
