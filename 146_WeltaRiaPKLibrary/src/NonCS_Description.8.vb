' Narrows a set of descriptions to those that apply to a given windowset, window or glass, then
' formats and validates each one. Formatting runs in a fixed order: overall settings from the
' OverallTable, per-section settings from the SectionTable, item formatting, and conditional
' formatting. Validation then hides blank items, and segments or sections left with nothing
' visible. Most section settings are written straight onto the matching section. Product and
' mullion options are first gathered into local variables and applied once, after every
' SectionTable record has been read.
Imports System.Xml
Imports WeltaRia.AdminToolsLibrary
Imports WeltaRia.CommonLibrary
Imports WeltaRia.PKDataAccess
Imports WeltaRia.ProductKnowledgeInterface
Imports WeltaRia.WindowClassLibrary

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region " Private Methods: Apply Description Formatting (modify Description Table, Section Table, and Item Override Table objects) "

    ''' <summary>
    ''' An empty RestrictedWindowsets list means the description has no restriction, so it is kept.
    ''' Otherwise it is kept only if the list contains SourceWindowset. The input order is preserved
    ''' in the returned list.
    ''' </summary>
    Private Function GetApplicableDescriptions(ByVal descriptions As IEnumerable(Of Description), ByVal SourceWindowset As AWindowset) As DescriptionList

        'this function returns all of the descriptions which are applicable for this windowset

        Dim AllowedDescriptions As DescriptionList = New DescriptionList
        For Each Descr As Description In descriptions
            If (Descr.RestrictedWindowsets.Count = 0 OrElse Descr.RestrictedWindowsets.Contains(SourceWindowset)) Then AllowedDescriptions.Add(Descr)
        Next
        Return AllowedDescriptions

    End Function
    ''' <summary>
    ''' Same filtering as the windowset overload, but against RestrictedUnits. A description with no
    ''' restricted units applies to every window; otherwise SourceWindow must appear in that list.
    ''' </summary>
    Private Function GetApplicableDescriptions(ByVal descriptions As IEnumerable(Of Description), ByVal SourceWindow As AWindow) As DescriptionList

        'this function returns all of the descriptions which are applicable for this window

        Dim AllowedDescriptions As DescriptionList = New DescriptionList
        For Each Descr As Description In descriptions
            If (Descr.RestrictedUnits.Count = 0 OrElse Descr.RestrictedUnits.Contains(SourceWindow)) Then AllowedDescriptions.Add(Descr)
        Next

        Return AllowedDescriptions

    End Function

    ''' <summary>
    ''' Glass has no restriction list of its own, so a restricted description is kept when any of
    ''' its restricted windows holds SourceGlass.
    ''' </summary>
    Private Function GetApplicableDescriptions(ByVal descriptions As IEnumerable(Of Description), ByVal SourceGlass As Glass) As DescriptionList

        'this function returns all of the descriptions which are applicable for this glass

        Dim AllowedDescriptions As DescriptionList = New DescriptionList
        For Each Descr As Description In descriptions
            ' An unrestricted description applies to every glass.
            If Descr.RestrictedUnits.Count = 0 Then
                AllowedDescriptions.Add(Descr)
            Else
                For Each x As AWindow In Descr.RestrictedUnits
                    ' A window counts only when its SubUnitType is non-zero and its glass
                    ' collection is non-empty and contains SourceGlass; any other window is passed
                    ' over.
                    If x.SubUnitType <> 0 AndAlso x.glass.Count > 0 AndAlso x.glass.Contains(SourceGlass) Then
                        AllowedDescriptions.Add(Descr)
                        ' Leaving after the first matching window adds the description once, even
                        ' if several restricted windows hold the same glass.
                        Exit For
                    End If
                Next
            End If
        Next

        Return AllowedDescriptions

    End Function

    ''' <summary>
    ''' Rules-based descriptions skip all formatting, including the conditional step, but are still
    ''' validated and sorted like every other description.
    ''' </summary>
    Private Sub ModifyDescriptions(ByVal descriptions As IEnumerable(Of Description), ByVal Source As DescriptionSource)

        'this sub formats each of the given descriptions based on possible formatting information in the Description Table and the 
        'Section Table.

        For Each Descr As Description In descriptions

            'apply the format information from the DescriptionTable
            'IF the description is Rules based, then don't format, just apply conditional formatting
            If Not Descr.IsRulesBased Then
                ' For a full description, overall settings are applied before section settings,
                ' and section settings before item formatting, so section records can override the
                ' overall defaults pushed onto every section.
                If (Descr.IsFullDescription) Then
                    ApplyOverallFormattingForFullDescription(Descr)
                    ApplySectionFormattingForFullDescription(Descr)
                    ApplyItemFormattingForFullDescription(Descr)
                Else 'apply formatting for partial description
                    ApplyFormattingForPartialDescription(Descr)
                End If
                ' Conditional formatting runs after the table-driven formatting, and it is the
                ' only step that receives Source.
                ApplyConditionalFormatting(Descr, Source)
            End If

            'apply the validation
            ApplyValidation(Descr)
            ' Sorting comes last, after validation has settled which items, segments and sections
            ' are visible.
            Descr.Sort()
        Next

    End Sub

    ''' <summary>
    ''' Works bottom-up: items with blank text are hidden first, then a segment is hidden if none of
    ''' its items is still visible, then a section is hidden if none of its segments is still
    ''' visible. Nothing here sets Visible back to True.
    ''' </summary>
    Private Sub ApplyValidation(ByVal SourceDescription As Description)

        'this validates the descriptions by ensuring that a null value is not included by default
        For Each Secti As DescriptionSection In SourceDescription.Sections
            ' Sections that are already hidden are left untouched, and their items keep their
            ' current visibility.
            If Not Secti.Visible Then Continue For
            'assume that no segments should be visible
            Dim HideSection As Boolean = True
            ' A segment that is skipped as already hidden leaves HideSection unchanged. So a
            ' section whose segments are all hidden ends up hidden too.
            For Each Segm As DescriptionSegment In Secti.Segments
                If Not Segm.Visible Then Continue For
                'assume that no items should be visible
                Dim HideSegment As Boolean = True
                For Each Itm As DescriptionItem In Segm.Items
                    ' A value made only of whitespace counts as blank. For example, ValueDisplay "
                    ' " with ShowBlankValue False hides the item. With ShowBlankValue True the
                    ' item keeps its current visibility.
                    If Not Itm.ShowBlankValue AndAlso Itm.ValueDisplay.Trim = String.Empty Then
                        Itm.Visible = False
                    ElseIf Itm.Visible Then
                        HideSegment = False
                    End If
                Next

                'since no items should be visible then hide the segment
                If Not HideSegment Then
                    ' One segment with a visible item is enough to keep its section visible.
                    HideSection = False
                Else
                    ' This also hides a segment that has no items at all.
                    Segm.Visible = False
                End If
            Next


            'since no Segments should be visible then hide the section
            If HideSection Then
                ' A visible section with no segments, or with every segment hidden, is hidden
                ' here.
                Secti.Visible = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads each OverallTable record, using the upper-cased Attr1 as the command and AttrValue as
    ''' its argument. Records are applied in table order, so a later record for the same command
    ''' overrides an earlier one. Unknown commands are ignored.
    ''' </summary>
    Private Sub ApplyOverallFormattingForFullDescription(ByVal SourceDescription As Description)

        Dim newAttrValue As String
        Dim phraseOptionHasValue As Nullable(Of Boolean)
        Dim listOptionHasValue As Nullable(Of Boolean)

        ' Holds the header characters for the current record; it is cleared before each use, so
        ' nothing carries over between records.
        Dim overallSectionPhase As New System.Text.StringBuilder
        'set the Overall options based on the Overall information in the Overall Table
        For Each attrRec As AttributeRecord In SourceDescription.OverallTable
            newAttrValue = attrRec.AttrValue
            ' Only the command name is upper-cased here. Each case below decides for itself
            ' whether its value is compared case-insensitively.
            Select Case attrRec.Attr1.ToUpper
                Case "DELIMITER"
                    ' The delimiter text is stored as given, with no case change or trimming.
                    SourceDescription.SectionDelimeter = newAttrValue
                Case TABLE_OVERALL_COMMAND_SHOW_HEADER_NAMES
                    phraseOptionHasValue = Nothing
                    Select Case newAttrValue.ToUpper
                        Case "TRUE"
                            phraseOptionHasValue = True
                        Case "FALSE"
                            phraseOptionHasValue = False
                    End Select
                    ' TRUE and FALSE match in any letter case. Any other value leaves
                    ' ShowSectionHeaders as it was, rather than turning it off.
                    If phraseOptionHasValue.HasValue Then SourceDescription.ShowSectionHeaders = phraseOptionHasValue.Value
                Case TABLE_OVERALL_COMMAND_HEADER_CHARACTERS
                    ' The header characters are replaced for this record, not appended to earlier
                    ' ones.
                    overallSectionPhase.Remove(0, overallSectionPhase.Length)
                    overallSectionPhase.Append(newAttrValue)
                    ' When the value matches the no-header keyword, in any letter case, each
                    ' section is given an empty string instead of the keyword.
                    If overallSectionPhase.ToString.ToUpper = TABLE_OVERALL_COMMAND_NO_HEADER_CHARACTERS Then
                        overallSectionPhase.Remove(0, overallSectionPhase.Length)
                    End If
                    ' Pushed onto every section in the description. A SectionTable record
                    ' processed later can still change individual sections.
                    For Each descrSection As DescriptionSection In SourceDescription.Sections
                        descrSection.HeaderCharacters = overallSectionPhase.ToString
                    Next
                Case "SHOWPREFIXONSINGLEENTRY"
                    newAttrValue = attrRec.AttrValue
                    listOptionHasValue = Nothing
                    Select Case newAttrValue.ToUpper
                        Case "TRUE"
                            listOptionHasValue = True
                        Case "FALSE"
                            listOptionHasValue = False
                    End Select
                    If listOptionHasValue.HasValue Then
                        For Each descrSection As DescriptionSection In SourceDescription.Sections
                            descrSection.ShowPrefixOnSingleSegment = listOptionHasValue.Value
                        Next
                    End If
                Case TABLE_OVERALL_COMMAND_LINE_FEED_COUNT
                    Dim newNumberOfFeeds As Integer
                    ' A value that does not parse as an integer, such as "two", leaves
                    ' LineFeedsBetweenSections unchanged.
                    If Integer.TryParse(newAttrValue, newNumberOfFeeds) Then SourceDescription.LineFeedsBetweenSections = newNumberOfFeeds
                Case "ALLENDLINES"
                    newAttrValue = attrRec.AttrValue
                    listOptionHasValue = Nothing
                    Select Case newAttrValue.ToUpper
                        Case "TRUE"
                            listOptionHasValue = True
                        Case "FALSE"
                            listOptionHasValue = False
                    End Select
                    ' As with the other boolean commands, only TRUE or FALSE in any letter case
                    ' changes AllEndLines.
                    If listOptionHasValue.HasValue Then SourceDescription.AllEndLines = listOptionHasValue.Value
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Each SectionTable record names a section in Attr1, a command in Attr2 (compared
    ''' upper-cased), and an argument in AttrValue, with Attr3 used by the display-mapping commands.
    ''' Simple settings are written to the section at once. Product-type, delimiter and mullion
    ''' options are collected and applied after the loop, so where those records sit in the table
    ''' does not matter.
    ''' </summary>
    Private Sub ApplySectionFormattingForFullDescription(ByVal SourceDescription As Description)

        ' Defaults used when no record sets them: product type shown for one-wide, no forced
        ' product type, no one-wide override.
        Dim showProductTypeForOneWide As Boolean = True
        ' Can only be switched on below; a FALSE record cannot reset it once a TRUE record has
        ' been read.
        Dim SetProductTypeForAll As Boolean = False
        Dim UseProductTypeOnOneWide As Boolean = False
        Dim mullSegmentToCorrect As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim productSection As DescriptionSection = Nothing
        Dim showMullSize As Boolean = True
        Dim showMullSizeNull As Boolean = False
        Dim mullSection As DescriptionSection = Nothing
        ' Default delimiters handed to the product section after the loop when no delimiter record
        ' supplies one.
        Dim OperationDelimiter As String = "/"
        Dim OverallSizeDelimiter As String = "x"

        'set the Overall options based on the Overall information in the Overall Table
        For Each attrRec As AttributeRecord In SourceDescription.SectionTable
            ' Records whose section name does not resolve to a section in this description are
            ' skipped entirely.
            Dim curSection As DescriptionSection = SourceDescription.Sections.GetSectionByName(attrRec.Attr1)
            If curSection Is Nothing Then Continue For

            Dim newAttrValue As String = String.Empty

            ' Boolean commands below only act on TRUE or FALSE in any letter case. Any other value
            ' keeps the section's current setting.
            Select Case attrRec.Attr2.ToUpper
                Case TABLE_SECTION_COMMAND_SHOW_SECTION
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            curSection.Visible = True
                        Case "FALSE"
                            curSection.Visible = False
                    End Select
                Case "REMOVEDUPLICATES"
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            curSection.CombineDuplicateSegments = True
                        Case "FALSE"
                            curSection.CombineDuplicateSegments = False
                    End Select
                Case TABLE_SECTION_COMMAND_SHOW_SECTION_HEADER
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            curSection.HeaderVisible = True
                        Case "FALSE"
                            curSection.HeaderVisible = False
                    End Select
                Case TABLE_SECTION_COMMAND_SECTION_HEADER_DISPLAY
                    curSection.HeaderText = attrRec.AttrValue
                Case TABLE_SECTION_COMMAND_SHOW_LOCATION_PREFIX
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            curSection.ShowPrefix = True
                        Case "FALSE"
                            curSection.ShowPrefix = False
                    End Select
                Case "SHOWPREFIXONSINGLEENTRY"
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            curSection.ShowPrefixOnSingleSegment = True
                        Case "FALSE"
                            curSection.ShowPrefixOnSingleSegment = False
                    End Select
                Case "LOCATIONPREFIX"
                    curSection.SegmentPrefix = attrRec.AttrValue
                Case "ROUNDVALUES"
                    newAttrValue = attrRec.AttrValue.ToUpper
                    ' A Nullable is used so that an unrecognised value changes no item, instead of
                    ' forcing False.
                    Dim whichOption As Nullable(Of Boolean) = Nothing
                    Select Case newAttrValue
                        Case "TRUE"
                            whichOption = True
                        Case "FALSE"
                            whichOption = False
                    End Select
                    ' Applies to the items the section holds right now; items added to the section
                    ' afterwards keep their own setting.
                    If whichOption.HasValue Then
                        For Each whichSegment As DescriptionSegment In curSection.Segments
                            For Each whichItem As DescriptionItem In whichSegment.Items
                                whichItem.RoundValues = whichOption.Value
                            Next
                        Next
                    End If
                Case "ROUNDINGTOLERANCE"
                    Dim newRoundingTolerance As Single
                    ' The tolerance is parsed with the current culture's rules. If parsing fails,
                    ' the items keep their existing tolerance.
                    If Single.TryParse(attrRec.AttrValue, newRoundingTolerance) Then
                        For Each whichSegment As DescriptionSegment In curSection.Segments
                            For Each whichItem As DescriptionItem In whichSegment.Items
                                whichItem.RoundingTolerance = newRoundingTolerance
                            Next
                        Next
                    End If
                Case "REPORTASDECIMAL"
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Dim whichOption As Nullable(Of Boolean) = Nothing
                    Select Case newAttrValue
                        Case "TRUE"
                            whichOption = True
                        Case "FALSE"
                            whichOption = False
                    End Select

                    If whichOption.HasValue Then
                        For Each whichSegment As DescriptionSegment In curSection.Segments
                            For Each whichItem As DescriptionItem In whichSegment.Items
                                whichItem.ReportAsDecimal = whichOption.Value
                            Next
                        Next
                    End If
                ' The name check is an exact string comparison of Attr1 with the product section
                ' name. Every product-only command below uses the same test.
                Case TABLE_SECTION_COMMAND_INCLUDE_SERIES
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For
                    ' Each Include command passes AttrValue unchanged, together with the key of
                    ' the item it controls.
                    IncludeSectionItem(curSection, attrRec.AttrValue, "Series")
                Case TABLE_SECTION_COMMAND_INCLUDE_PRODUCT_TYPE
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    ' Only TRUE or FALSE change the one-wide flag. The section is remembered so
                    ' the flags can be applied to it after the loop.
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            showProductTypeForOneWide = True
                        Case "FALSE"
                            showProductTypeForOneWide = False
                    End Select
                    ' The first qualifying product record fixes productSection; later records do
                    ' not replace it.
                    If productSection Is Nothing Then productSection = curSection

                Case TABLE_SECTION_COMMAND_INCLUDE_SHAPE
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For
                    IncludeSectionItem(curSection, attrRec.AttrValue, "Shape")
                Case TABLE_SECTION_COMMAND_INCLUDE_OA_SIZE
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    IncludeSectionItem(curSection, attrRec.AttrValue, ITEM_KEY_OVERALL_SIZE)
                Case TABLE_SECTION_COMMAND_INCLUDE_OPERATION
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    IncludeSectionItem(curSection, attrRec.AttrValue, "Operation")

                Case TABLE_SECTION_COMMAND_SERIES_DISPLAY
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    ' Display mappings pass Attr3 and AttrValue as a pair for the named item.
                    FormatSectionItem(curSection, "Series", attrRec.Attr3, attrRec.AttrValue)

                Case TABLE_SECTION_COMMAND_SHAPE_DISPLAY
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    FormatSectionItem(curSection, "Shape", attrRec.Attr3, attrRec.AttrValue)
                Case TABLE_SECTION_COMMAND_PRODUCT_TYPE_DISPLAY
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    ' The same mapping is applied to both the product type item and the base type
                    ' item, so the two display consistently.
                    FormatSectionItem(curSection, ITEM_KEY_PRODUCT_TYPE, attrRec.Attr3, attrRec.AttrValue)
                    FormatSectionItem(curSection, ITEM_KEY_BASE_TYPE, attrRec.Attr3, attrRec.AttrValue)

                Case TABLE_SECTION_COMMAND_ALWAYS_USE_PRODUCT_TYPE
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    ' Only TRUE has an effect; see the note on SetProductTypeForAll.
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            SetProductTypeForAll = True
                    End Select

                    If productSection Is Nothing Then productSection = curSection
                Case TABLE_SECTION_COMMAND_USE_PRODUCT_TYPE_ON_ONE_WIDE
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case "TRUE"
                            UseProductTypeOnOneWide = True
                    End Select

                    If productSection Is Nothing Then productSection = curSection
                Case TABLE_SECTION_COMMAND_OPERATION_DISPLAY
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    ' Attr3 is the operation text to look for, and AttrValue is the text that
                    ' replaces it.
                    Dim newDisplayValue As String = attrRec.Attr3
                    Dim curDisplayValue As String = attrRec.AttrValue

                    'getting all of the "Operation items" in the specific section
                    'make sure there is something in the section for the Operation
                    Dim operationItems As List(Of DescriptionItem) = curSection.Segments.GetItemsByName("Operation")
                    If operationItems.Count > 0 Then
                        For Each Opnitm As DescriptionItem In operationItems

                            Dim tempOperations As String = Opnitm.ValueDisplay
                            ' Splits the displayed operations on the token. For example, "A",
                            ' token, "B" gives {"A","B"}. With Attr3 "B" and AttrValue "C", the
                            ' text is rejoined as "A", token, "C".
                            Dim listOfOperations As String() = tempOperations.Split(New String() {OPERATION_DELIMITER_TOKEN}, StringSplitOptions.None)
                            Dim operationExists As Boolean = False
                            ' The match is exact and case-sensitive against the whole entry, and
                            ' every matching entry is replaced, not just the first.
                            For count As Integer = 0 To listOfOperations.Length - 1
                                If listOfOperations(count) = newDisplayValue Then
                                    listOfOperations(count) = curDisplayValue
                                    operationExists = True
                                End If
                            Next

                            ' The item is rewritten only if something matched, so items without
                            ' the operation keep their text as it was.
                            If operationExists Then Opnitm.ValueDisplay = String.Join(OPERATION_DELIMITER_TOKEN, listOfOperations)
                        Next
                    End If

                Case TABLE_SECTION_COMMAND_INCLUDE_MULL_ORIENTATION
                    'this command is only relevant to the Mullion window
                    If attrRec.Attr1 <> MULL_SECTION_NAME Then Continue For
                    IncludeSectionItem(curSection, attrRec.AttrValue, ITEM_KEY_MULL_ORIENTATION)
                Case TABLE_SECTION_COMMAND_INCLUDE_MULL_OPTION
                    'this command is only relevant to the Mullion window
                    If attrRec.Attr1 <> MULL_SECTION_NAME Then Continue For
                    IncludeSectionItem(curSection, attrRec.AttrValue, ITEM_KEY_MULL_OPTION)
                Case TABLE_SECTION_COMMAND_INCLUDE_MULL_TYPE
                    'this command is only relevant to the Mullion window
                    If attrRec.Attr1 <> MULL_SECTION_NAME Then Continue For
                    IncludeSectionItem(curSection, attrRec.AttrValue, ITEM_KEY_MULL_TYPE)
                Case TABLE_SECTION_COMMAND_INCLUDE_MULL_SIZE
                    'this command is only relevant to the Mullion window
                    If attrRec.Attr1 <> MULL_SECTION_NAME Then Continue For
                    ' Only the value FALSE hides the mullion size, and it records which section
                    ' the setting applies to; any other value leaves showMullSize as it is.
                    Dim RemoveMullName As Boolean = attrRec.AttrValue.ToUpper = "FALSE"
                    If RemoveMullName Then
                        showMullSize = False
                        mullSection = curSection
                    End If

                Case TABLE_SECTION_COMMAND_MULL_VALUE_DISPLAY
                    'this command is only relevant to the Mullion window
                    If attrRec.Attr1 <> MULL_SECTION_NAME Then Continue For
                    ' The value is compared upper-cased against the mullion-answer keyword. A
                    ' match turns on showMullSizeNull and records the section.
                    newAttrValue = attrRec.AttrValue.ToUpper
                    Select Case newAttrValue
                        Case TABLE_SECTION_COMMAND_VALUE_MULL_ANSWER
                            showMullSizeNull = True
                            mullSection = curSection
                    End Select

                Case TABLE_SECTION_COMMAND_OPERATION_DELIMITER
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    If productSection Is Nothing Then productSection = curSection
                    OperationDelimiter = attrRec.AttrValue

                Case TABLE_SECTION_COMMAND_OVERALL_SIZE_DELIMITER
                    'this command is only relevant to the Product window
                    If attrRec.Attr1 <> PRODUCT_SECTION_NAME Then Continue For

                    If productSection Is Nothing Then productSection = curSection
                    OverallSizeDelimiter = attrRec.AttrValue

                Case TABLE_SECTION_COMMAND_ITEM_DELIMITER
                    Dim ItemDelimiter As String = attrRec.AttrValue
                    ' When the value matches the space keyword, in any letter case, an empty
                    ' string is stored as the item delimiter instead of the keyword. Any other
                    ' text is stored unchanged on every segment of the section.
                    If ItemDelimiter.ToUpper = TABLE_SECTION_VALUE_ITEM_DELIMITER_SPACE Then ItemDelimiter = String.Empty
                    For Each S As DescriptionSegment In curSection.Segments
                        S.ItemDelimeter = ItemDelimiter
                    Next

                Case "ORDER"
                    'set the order of the section
                    Dim newOrder As Integer
                    ' A non-integer value leaves the section's Order unchanged.
                    If Integer.TryParse(attrRec.AttrValue, newOrder) Then curSection.Order = newOrder
            End Select
        Next

        ' When no product record named a section, the product section is looked up by name so that
        ' the defaults below are still applied.
        If productSection Is Nothing Then productSection = SourceDescription.Sections.GetSectionByName(PRODUCT_SECTION_NAME)
        ' Runs once with the final flag values, after all records have been read.
        FormatProductTypeDisplay(productSection, showProductTypeForOneWide, SetProductTypeForAll, UseProductTypeOnOneWide)
        AddSectionTokenValue(productSection, OVERALL_SIZE_DELIMITER_TOKEN, OverallSizeDelimiter)
        AddSectionTokenValue(productSection, OPERATION_DELIMITER_TOKEN, OperationDelimiter)
        ' mullSection holds the section from the last mullion record that set it, or Nothing when
        ' no such record was found.
        SetMullSizeDisplay(mullSection, showMullSize, showMullSizeNull)
    End Sub

#End Region

End Class
