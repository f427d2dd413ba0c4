' Applies the formatting rows stored in a description's OverallTable to that same description,
' changing its own settings and those of its sections, segments and items in place. Each row is
' first matched on Attr1, which selects whole-description settings or commands aimed at a fixed,
' named section. Any other row is matched on Attr2, with Attr1 and Attr3 naming the target and
' AttrValue carrying the new value. Rows are applied in table order, so a later row for the same
' target overwrites an earlier one. Sections must already exist before the call; a row whose
' section or items cannot be found is skipped.
Option Strict Off
Option Explicit On

Imports WeltaRia.CSDescription.CSDescriptionModule
Imports PM_Forms = WeltaRia.UserInterface.PMForms
Imports WeltaRia.UserInterface


Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Walks every AttributeRecord in SourceDescription.OverallTable and mutates SourceDescription
    ''' directly; nothing is returned. Rows whose command or value is not recognised fall through
    ''' every Case and change nothing, so a bad row never stops the rows after it from being
    ''' applied.
    ''' </summary>
    Private Sub ApplyFormattingForPartialDescription(ByVal SourceDescription As Description)

        For Each DescoutTbl As PKDataAccess.AttributeRecord In SourceDescription.OverallTable

            ' Most branches read the value from this copy, but some read DescoutTbl.AttrValue
            ' directly; both hold the same string.
            Dim DescOutTblValue As String = DescoutTbl.AttrValue

            ' Attr1 is upper-cased before matching, so the literal cases below match in any letter
            ' case. If no Attr1 case matches, the row is passed to the Attr2 dispatch under Case
            ' Else.
            Select Case DescoutTbl.Attr1.ToUpper
                Case "DELIMITER"
                    ' Stored exactly as given, with no trimming or validation.
                    SourceDescription.SectionDelimeter = DescOutTblValue
                Case "ALLENDLINES"
                    ' Only "TRUE" or "FALSE", in any case, change AllEndLines. Any other text,
                    ' such as "yes", leaves the current setting as it is.
                    Select Case DescOutTblValue.ToUpper
                        Case "TRUE"
                            SourceDescription.AllEndLines = True
                        Case "FALSE"
                            SourceDescription.AllEndLines = False
                    End Select
                Case TABLE_PARTIAL_DESCRIPTION_SETTING_LINE_LIMIT
                    Dim LimitValue As Integer
                    ' A value that does not parse as an Integer, such as "ten" or an empty string,
                    ' leaves LineLimit unchanged. For example, "40" sets the limit to 40.
                    If Integer.TryParse(DescOutTblValue, LimitValue) Then
                        SourceDescription.LineLimit = LimitValue
                    End If
                Case "REMOVEDUPLICATES"
                    ' Nullable is used so that an unrecognised value can be told apart from an
                    ' explicit False and then ignored.
                    Dim b_removeDuplicates As Nullable(Of Boolean) = Nothing
                    Select Case DescOutTblValue.ToUpper
                        Case "TRUE"
                            b_removeDuplicates = True
                        Case "FALSE"
                            b_removeDuplicates = False
                    End Select

                    If b_removeDuplicates.HasValue Then
                        ' Applies to every section that exists at this point. Sections added
                        ' later, such as those created by new-line rows further down the table, do
                        ' not receive this setting.
                        For Each section As DescriptionSection In SourceDescription.Sections
                            section.CombineDuplicateSegments = b_removeDuplicates.Value
                        Next
                    End If
                Case TABLE_SECTION_COMMAND_OVERALL_SIZE_DELIMITER
                    ' Only the fixed overall-size section is targeted, and the row is skipped when
                    ' that section is absent.
                    Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OVERALL_SIZE_SECTION_NAME)
                    If Not sec Is Nothing Then
                        AddSectionTokenValue(sec, OVERALL_SIZE_DELIMITER_TOKEN, DescoutTbl.AttrValue)
                    End If
                Case TABLE_SECTION_COMMAND_OPERATION_DELIMITER
                    Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME)
                    If Not sec Is Nothing Then
                        AddSectionTokenValue(sec, OPERATION_DELIMITER_TOKEN, DescoutTbl.AttrValue)
                    End If
                ' Rewrites the text of each "Operation" item piece by piece. The shown value is
                ' split on OPERATION_DELIMITER_TOKEN, and every piece exactly equal to Attr3 is
                ' replaced with AttrValue. For example, with token T, "A T B T A", Attr3 "A" and
                ' value "X" give "X T B T X", while "B" stays as it was.
                Case TABLE_SECTION_COMMAND_OPERATION_DISPLAY
                    Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME)
                    If Not sec Is Nothing Then
                        Dim delimeter As String = DescoutTbl.Attr3
                        Dim newValue As String = DescoutTbl.AttrValue
                        Dim columns As List(Of DescriptionItem) = sec.Segments.GetItemsByName("Operation")
                        If columns.Count > 0 Then
                            For Each col As DescriptionItem In columns
                                ' StringSplitOptions.None keeps empty pieces, so rejoining with
                                ' the same token rebuilds the original layout, including leading,
                                ' trailing or doubled tokens.
                                Dim delimSlices() As String = col.ValueDisplay.Split(New String(0) {OPERATION_DELIMITER_TOKEN}, StringSplitOptions.None)
                                Dim updated As Boolean = False
                                For i As Integer = 0 To delimSlices.Length - 1
                                    ' The match is exact and case-sensitive on the whole piece. A
                                    ' piece with surrounding spaces, such as " A", will not match
                                    ' "A".
                                    If delimSlices(i) = delimeter Then
                                        delimSlices(i) = newValue
                                        updated = True
                                    End If
                                Next
                                ' The text is only rejoined when a piece was replaced, so
                                ' unmatched items keep their original ValueDisplay untouched.
                                If updated Then
                                    col.ValueDisplay = String.Join(OPERATION_DELIMITER_TOKEN, delimSlices)
                                End If
                            Next
                        End If
                    End If
                Case Else

                    ' From here Attr2 is the command and is upper-cased before matching. In most
                    ' branches Attr3, or Attr1 together with Attr3, identifies the target items or
                    ' section.
                    Select Case DescoutTbl.Attr2.ToUpper
                        Case TABLE_SECTION_COMMAND_ITEM_DELIMITER
                            Dim columnDelimeter As String = DescoutTbl.AttrValue
                            ' The value named by TABLE_SECTION_VALUE_ITEM_DELIMITER_SPACE is
                            ' turned into an empty string rather than stored literally. Any other
                            ' value becomes the delimiter of every segment in the section that
                            ' Attr1 names.
                            If columnDelimeter.ToUpper = TABLE_SECTION_VALUE_ITEM_DELIMITER_SPACE Then
                                columnDelimeter = String.Empty
                            End If
                            Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(DescoutTbl.Attr1)
                            If Not sec Is Nothing Then
                                For Each col As DescriptionSegment In sec.Segments
                                    col.ItemDelimeter = columnDelimeter
                                Next
                            End If
                        Case TABLE_ITEM_COMMAND_ITEM_VISIBLE
                            Dim setting As Nullable(Of Boolean) = Nothing

                            ' Only "TRUE" or "FALSE" change visibility; any other value leaves the
                            ' items unchanged.
                            Select Case DescOutTblValue.ToUpper
                                Case "TRUE"
                                    setting = True
                                Case "FALSE"
                                    setting = False
                            End Select
                            If setting.HasValue Then
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr3)

                                    col.Visible = setting.Value
                                Next
                            End If
                        Case "DISPLAYFORMAT"
                            ' KeyAndValue serves both as the default and as the result of the
                            ' first case. bIsValid, not toSet, decides whether anything is
                            ' written, so an unknown format such as "KEYS" changes no item.
                            Dim toSet As ItemDisplayType = ItemDisplayType.KeyAndValue ' to prevent uninitialized warning
                            Dim bIsValid As Boolean = False
                            Select Case DescoutTbl.AttrValue.ToUpper
                                Case DISPLAY_FORMAT_KEY_AND_VALUE
                                    bIsValid = True
                                Case DISPLAY_FORMAT_KEY_ONLY
                                    toSet = ItemDisplayType.KeyOnly
                                    bIsValid = True
                                Case DISPLAY_FORMAT_VALUE_ONLY
                                    toSet = ItemDisplayType.ValueOnly
                                    bIsValid = True
                            End Select
                            If bIsValid Then
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr3)
                                    col.DisplayType = toSet
                                Next
                            End If
                        Case "LOCATIONPREFIX"
                            ' Here the section is looked up by Attr3 alone, unlike the show-prefix
                            ' commands below, which combine Attr1 and Attr3.
                            Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(DescoutTbl.Attr3)
                            If Not sec Is Nothing Then
                                sec.SegmentPrefix = DescOutTblValue
                            End If
                        Case TABLE_SECTION_COMMAND_SHOW_LOCATION_PREFIX
                            Dim ShowPrefixValue As Nullable(Of Boolean) = Nothing
                            Select Case DescOutTblValue.ToUpper
                                Case "TRUE"
                                    ShowPrefixValue = True
                                Case "FALSE"
                                    ShowPrefixValue = False
                            End Select
                            If ShowPrefixValue.HasValue Then
                                ' The section name is built as Attr1, a spaced hyphen, then Attr3.
                                ' For example, Attr1 "Frame" and Attr3 "Left" look up "Frame -
                                ' Left"; a name laid out differently is not found, and the row is
                                ' skipped.
                                Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(DescoutTbl.Attr1 & " - " & DescoutTbl.Attr3)
                                If Not sec Is Nothing Then
                                    sec.ShowPrefix = ShowPrefixValue.Value
                                End If
                            End If
                        Case "SHOWPREFIXONSINGLEENTRY"
                            Dim showPrefixOnSingleEntry As Nullable(Of Boolean) = Nothing
                            Select Case DescOutTblValue.ToUpper
                                Case "TRUE"
                                    showPrefixOnSingleEntry = True
                                Case "FALSE"
                                    showPrefixOnSingleEntry = False
                            End Select
                            If showPrefixOnSingleEntry.HasValue Then
                                ' This uses the same "Attr1 - Attr3" naming as the show-prefix
                                ' command above.
                                Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(DescoutTbl.Attr1 & " - " & DescoutTbl.Attr3)
                                If Not sec Is Nothing Then
                                    sec.ShowPrefixOnSingleSegment = showPrefixOnSingleEntry.Value
                                End If
                            End If
                        Case "DIMENSIONANSWERDISPLAY", TABLE_ITEM_COMMAND_QUESTION_ANSWER_DISPLAY, TABLE_ITEM_COMMAND_ITEM_KEY_AND_VALUE_DISPLAY
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr3)
                                ' AttrValue must hold exactly one "=". "Width = 36" gives
                                ' KeyDisplay "Width" and ValueDisplay "36" after trimming. "Width"
                                ' alone, or "a=b=c", yields a split count other than 2, so that
                                ' item is left unchanged. The split repeats for each item but
                                ' always gives the same result.
                                Dim valueSplice() As String = DescOutTblValue.Split("="c)
                                If valueSplice.Length = 2 Then
                                    Dim key As String = valueSplice(0)
                                    Dim value As String = valueSplice(1)

                                    col.KeyDisplay = key.Trim()
                                    col.ValueDisplay = value.Trim()
                                End If


                            Next

                        Case "DIMENSIONNAME", "QUESTIONNAME", TABLE_ITEM_COMMAND_ITEM_KEY_DISPLAY
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr3)

                                ' Only the key text is replaced, and the value is stored
                                ' untrimmed.
                                col.KeyDisplay = DescOutTblValue
                            Next
                        Case "DIMENSIONANSWERNAME", "QUESTIONANSWERNAME", TABLE_ITEM_COMMAND_ITEM_VALUE_DISPLAY
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr3)

                                col.ValueDisplay = DescOutTblValue
                            Next
                        ' The meaning is inverted on purpose: an instruction to ignore blank
                        ' answers ("TRUE") sets ShowBlankValue to False, and "FALSE" sets it to
                        ' True. Any other text changes nothing.
                        Case TABLE_ITEM_COMMAND_IGNORE_BLANK_ANSWERS
                            Dim IgnoreValue As Nullable(Of Boolean) = Nothing

                            Select Case DescOutTblValue.ToUpper
                                Case "TRUE"
                                    IgnoreValue = False
                                Case "FALSE"
                                    IgnoreValue = True
                            End Select

                            If IgnoreValue.HasValue Then


                                ' This branch and the prefix, suffix, decimal and rounding
                                ' branches below pass Attr1 and Attr3 to the lookup. The
                                ' visibility, display-format and text branches above pass only
                                ' Attr3.
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                    col.ShowBlankValue = IgnoreValue.Value
                                Next

                            End If
                        Case TABLE_ITEM_COMMAND_IGNORE_QUESTION_VISIBILITY
                            ' This can only turn items visible; a value other than "TRUE" does
                            ' nothing. The items are found by Attr1 alone, not Attr3.
                            If DescoutTbl.AttrValue.ToUpper = "TRUE" Then
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1)

                                    col.Visible = True
                                Next
                            End If
                        Case TABLE_ITEM_COMMAND_QUESTION_PREFIX, TABLE_ITEM_COMMAND_ITEM_KEY_PREFIX
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                col.KeyPrefix = DescOutTblValue
                            Next
                        Case TABLE_ITEM_COMMAND_QUESTION_SUFFIX, TABLE_ITEM_COMMAND_ITEM_KEY_SUFFIX
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                col.KeySuffix = DescOutTblValue
                            Next
                        Case TABLE_ITEM_COMMAND_QUESTION_ANSWER_PREFIX, TABLE_ITEM_COMMAND_ITEM_VALUE_PREFIX
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                col.ValuePrefix = DescOutTblValue
                            Next
                        Case TABLE_ITEM_COMMAND_QUESTION_ANSWER_SUFFIX, TABLE_ITEM_COMMAND_ITEM_VALUE_SUFFIX
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                col.ValueSuffix = DescOutTblValue
                            Next
                        Case "ITEMPREFIX"
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                col.ItemPrefix = DescOutTblValue
                            Next
                        Case "ITEMSUFFIX"
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                col.ItemSuffix = DescOutTblValue
                            Next
                        ' For the fixed series section, only "Series" items whose ValueID equals
                        ' Attr3 get the new display text, so one row renames one series value. The
                        ' product-type and shape branches below follow the same pattern for their
                        ' own sections.
                        Case TABLE_SECTION_COMMAND_SERIES_DISPLAY
                            Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_SERIES_SECTION_NAME)
                            If Not sec Is Nothing Then

                                For Each col As DescriptionItem In sec.Segments.GetItemsByName("Series")
                                    If col.ValueID = DescoutTbl.Attr3 Then
                                        col.ValueDisplay = DescOutTblValue
                                    End If
                                Next
                            End If
                        Case TABLE_SECTION_COMMAND_PRODUCT_TYPE_DISPLAY
                            ' This matches on ITEM_KEY_PRODUCT_TYPE instead of a literal item
                            ' name, but otherwise works like the series branch.
                            Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_PRODUCT_TYPE_SECTION_NAME)
                            If Not sec Is Nothing Then

                                For Each col As DescriptionItem In sec.Segments.GetItemsByName(ITEM_KEY_PRODUCT_TYPE)
                                    If col.ValueID = DescoutTbl.Attr3 Then
                                        col.ValueDisplay = DescOutTblValue
                                    End If
                                Next
                            End If
                        Case TABLE_SECTION_COMMAND_SHAPE_DISPLAY
                            Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_SHAPE_SECTION_NAME)
                            If Not sec Is Nothing Then

                                ' The match on ValueID is an exact string comparison against
                                ' Attr3.
                                For Each col As DescriptionItem In sec.Segments.GetItemsByName("Shape")
                                    If col.ValueID = DescoutTbl.Attr3 Then
                                        col.ValueDisplay = DescOutTblValue
                                    End If
                                Next
                            End If
                        Case "ENDSLINE"
                            Dim EndsLine As Nullable(Of Boolean) = Nothing
                            Select Case DescOutTblValue.ToUpper
                                Case "TRUE"
                                    EndsLine = True
                                Case "FALSE"
                                    EndsLine = False
                            End Select
                            ' EndOfLine is only set for a recognised "TRUE" or "FALSE"; other
                            ' values are ignored.
                            If EndsLine.HasValue Then
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr3)

                                    col.EndOfLine = EndsLine.Value
                                Next
                            End If

                        ' This branch adds structure instead of changing it. AttrValue must be an
                        ' integer, and it becomes both the item's Order and the section's name
                        ' suffix and position. For example, "5" adds section "NewLine_5" at order
                        ' 5, holding one visible item that shows a single space and ends the line.
                        ' A value that is not an integer adds nothing.
                        Case PARTIAL_DESCRIPTION_COMMAND_NEW_LINE
                            Dim descItem As New DescriptionItem
                            ' The order is set below from the parsed AttrValue, which also
                            ' names and places the section.
                            descItem.Visible = True
                            descItem.EndOfLine = True
                            ' With ValueOnly and a value of a single space, the "New Line" key
                            ' text is not shown in the output.
                            descItem.DisplayType = ItemDisplayType.ValueOnly
                            descItem.ValueDisplay = " "
                            descItem.KeyDisplay = "New Line"

                            Dim value As String = DescoutTbl.AttrValue
                            Dim order As Integer
                            If Int32.TryParse(value, order) Then
                                descItem.Order = order
                                Dim sectionName As String = "NewLine_" & value
                                Dim newLineSection As New DescriptionSection(sectionName, sectionName, order)
                                newLineSection.AddItem(sectionName, SegmentKeyType.Text, descItem)
                                ' The key type of the newly added first segment is set again
                                ' explicitly, after it was already passed to AddItem.
                                newLineSection.Segments(0).KeyType = SegmentKeyType.Text
                                ' Adding to Sections while looping over OverallTable is allowed,
                                ' because the loop enumerates the table and not the section
                                ' collection.
                                SourceDescription.Sections.Add(newLineSection)
                            End If

                        Case TABLE_ITEM_COMMAND_GRILLE_APP_NAME
                            ' The grille app and grille pattern branches replace the display text
                            ' of items in their fixed sections whose ValueID equals Attr3. They
                            ' read AttrValue directly, which holds the same text as
                            ' DescOutTblValue.
                            Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_GRILLES_GRILLE_APP_SECTION_NAME)
                            If Not sec Is Nothing Then

                                For Each col As DescriptionItem In sec.Segments.GetItemsByName("GrilleApp")
                                    If col.ValueID = DescoutTbl.Attr3 Then
                                        col.ValueDisplay = DescoutTbl.AttrValue
                                    End If
                                Next
                            End If

                        Case TABLE_ITEM_COMMAND_GRILLE_PATTERN_NAME
                            Dim sec As DescriptionSection = SourceDescription.Sections.GetSectionByName(PARTIAL_DESC_GRILLES_GRILLE_PATTERN_SECTION_NAME)
                            If Not sec Is Nothing Then

                                For Each col As DescriptionItem In sec.Segments.GetItemsByName("GrillePattern")
                                    If col.ValueID = DescoutTbl.Attr3 Then
                                        col.ValueDisplay = DescoutTbl.AttrValue
                                    End If
                                Next
                            End If

                        Case "REPORTASDECIMAL"
                            Dim reportAsDecimal As Nullable(Of Boolean) = Nothing
                            Select Case DescOutTblValue.ToUpper
                                Case "TRUE"
                                    reportAsDecimal = True
                                Case "FALSE"
                                    reportAsDecimal = False
                            End Select
                            ' Only "TRUE" or "FALSE" change ReportAsDecimal on the matched items.
                            If reportAsDecimal.HasValue Then
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)
                                    col.ReportAsDecimal = reportAsDecimal.Value
                                Next
                            End If

                        Case "ROUNDVALUES"
                            Dim RoundValues As Nullable(Of Boolean) = Nothing
                            Select Case DescOutTblValue.ToUpper
                                Case "TRUE"
                                    RoundValues = True
                                Case "FALSE"
                                    RoundValues = False
                            End Select
                            ' Only "TRUE" or "FALSE" change RoundValues. Any other text leaves the
                            ' setting unchanged.
                            If RoundValues.HasValue Then
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)

                                    col.RoundValues = RoundValues.Value
                                Next

                            End If
                        Case "ROUNDINGTOLERANCE"
                            Dim roundingTolerance As Single
                            ' Single.TryParse follows the current culture's number format, so
                            ' "0.5" may fail to parse where the decimal separator is a comma. A
                            ' failed parse leaves every item's tolerance unchanged.
                            If Single.TryParse(DescoutTbl.AttrValue, roundingTolerance) Then
                                For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)
                                    col.RoundingTolerance = roundingTolerance
                                Next
                            End If

                        ' This case is reached only when Attr1 is not "DELIMITER", because such
                        ' rows are caught by the Attr1 case at the top. Here the delimiter is set
                        ' per item, not for the whole description.
                        Case "DELIMITER"
                            For Each col As DescriptionItem In GetItemsByLookupValue(SourceDescription, DescoutTbl.Attr1, DescoutTbl.Attr3)
                                col.Delimeter = DescOutTblValue
                            Next

                    End Select
            End Select
        Next

    End Sub
End Class
