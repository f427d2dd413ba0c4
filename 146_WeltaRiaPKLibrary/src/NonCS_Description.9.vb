' Sets which items of a generated description are shown and how they read. It works on
' DescriptionSection objects whose Segments hold named items. Three helpers switch between
' product-type and base-type items, between mull size and mull answer items, and any named item
' from a TRUE/FALSE string, while AddSectionTokenValue records a token replacement on a section.
' ApplyItemFormattingForFullDescription walks the description's ItemTable row by row, finds the
' section each row names and applies the row's command to the matching items. Rows run in table
' order, so a later row for the same item and property overwrites an earlier one.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.CoreLibrary
Imports WeltaRia.DAL
Imports WeltaRia.CoreDrawLibrary

Partial Public Class NonCS_Description

    Inherits VSAPKLibrary

#Region " Constants "

#Region " GetDescription Helper Constants- referred to as Tokens in this class "



#End Region

#End Region

#Region " Helper Methods - Description Item Formatting Methods "

#Region " FormatProductTypeDisplay "

    ''' <summary>
    ''' Decides whether product-type or base-type items show in a section. DisplayProductType False
    ''' hides both kinds. AlwaysUseProductType shows product type over base type everywhere.
    ''' Otherwise UseProdTypeOn1Wide picks between showing base type everywhere and switching to
    ''' product type only on one-wide windowsets. A Nothing section is left alone.
    ''' </summary>
    Private Sub FormatProductTypeDisplay(ByVal ProductSection As DescriptionSection, _
        ByVal DisplayProductType As Boolean, ByVal AlwaysUseProductType As Boolean, _
        ByVal UseProdTypeOn1Wide As Boolean)

        If ProductSection Is Nothing = False Then

            If DisplayProductType = True Then

                If AlwaysUseProductType = True Then

                    ' Every product-type item in every segment is made visible and every base-type
                    ' item hidden, whatever the windowset width.
                    Dim ProdTypeItems = ProductSection.Segments.GetItemsByName(ITEM_KEY_PRODUCT_TYPE)

                    For Each ProdTypeItem In ProdTypeItems

                        ProdTypeItem.Visible = True

                    Next

                    Dim BaseTypeItems = ProductSection.Segments.GetItemsByName(ITEM_KEY_BASE_TYPE)

                    For Each BaseTypeItem In BaseTypeItems

                        BaseTypeItem.Visible = False

                    Next

                Else

                    ' Ignore product types on 1 Wide Windowsets
                    If UseProdTypeOn1Wide = False Then

                        ' The loop variable names run opposite to the keys: this first loop hides
                        ' the product-type items and the next one shows the base-type items.
                        Dim BaseTypeItems = ProductSection.Segments.GetItemsByName(ITEM_KEY_PRODUCT_TYPE)

                        For Each BaseTypeItem In BaseTypeItems

                            BaseTypeItem.Visible = False

                        Next

                        Dim ProdTypeItems = ProductSection.Segments.GetItemsByName(ITEM_KEY_BASE_TYPE)

                        For Each ProdTypeItem In ProdTypeItems

                            ProdTypeItem.Visible = True

                        Next

                    Else

                        ' Segments are checked one at a time because the choice depends on each
                        ' segment's own windowset key, not on the section as a whole.
                        For Each WindowsetSegment In ProductSection.Segments

                            Dim ProdTypeItem = WindowsetSegment.Items.GetItemByName(ITEM_KEY_PRODUCT_TYPE)
                            Dim BaseTypeItem = WindowsetSegment.Items.GetItemByName(ITEM_KEY_BASE_TYPE)

                            ' A segment is changed only when it has both items, its key type is
                            ' Windowset and its key casts to AWindowset. Any other segment keeps
                            ' whatever visibility it already had.
                            If ProdTypeItem Is Nothing = False AndAlso BaseTypeItem Is Nothing = False Then

                                If WindowsetSegment.KeyType = SegmentKeyType.Windowset Then

                                    Dim WindowsetInfo = TryCast(WindowsetSegment.Key, AWindowset)

                                    If WindowsetInfo Is Nothing = False Then

                                        ' Only NumberWide = 1 switches to product type; a two-wide
                                        ' windowset, for example, is not touched by this branch.
                                        If WindowsetInfo.NumberWide = 1 Then

                                            ProdTypeItem.Visible = True
                                            BaseTypeItem.Visible = False

                                        End If

                                    End If

                                End If

                            End If

                        Next

                    End If

                End If

            Else

                ' With product type turned off, both the product-type and base-type items are
                ' hidden, so neither appears in the description.
                Dim ProdTypeItems = ProductSection.Segments.GetItemsByName(ITEM_KEY_PRODUCT_TYPE)

                For Each ProdTypeItem In ProdTypeItems

                    ProdTypeItem.Visible = False

                Next

                Dim BaseTypeItems = ProductSection.Segments.GetItemsByName(ITEM_KEY_BASE_TYPE)

                For Each BaseTypeItem In BaseTypeItems

                    BaseTypeItem.Visible = False

                Next

            End If

        End If

    End Sub

#End Region

#Region " SetMullSizeDisplay "

    ''' <summary>
    ''' Controls the mull size item and the "MullValue" answer item of a mull section. When
    ''' ShowMullSize is True but ShowAnswerInsteadOfSize is False, nothing is changed and both keep
    ''' their current visibility. When ShowMullSize is False, only the size items are hidden and the
    ''' answer items are left as they were.
    ''' </summary>
    Private Sub SetMullSizeDisplay(ByVal MullSection As DescriptionSection, _
        ByVal ShowMullSize As Boolean, ByVal ShowAnswerInsteadOfSize As Boolean)

        If MullSection Is Nothing = False Then

            If ShowMullSize = True Then

                If ShowAnswerInsteadOfSize = True Then

                    ' The answer item is looked up by the literal name "MullValue", the same name
                    ' FormatSectionItem is called with for mull answer rows.
                    Dim MullValueItems = MullSection.Segments.GetItemsByName("MullValue")

                    For Each MullValueItem In MullValueItems

                        MullValueItem.Visible = True

                    Next

                    Dim MullSizeItems = MullSection.Segments.GetItemsByName(ITEM_KEY_MULL_SIZE)

                    For Each MullSizeItem In MullSizeItems

                        MullSizeItem.Visible = False

                    Next

                End If

            Else

                Dim MullSizeItems = MullSection.Segments.GetItemsByName(ITEM_KEY_MULL_SIZE)

                For Each MullSizeItem In MullSizeItems

                    MullSizeItem.Visible = False

                Next

            End If

        End If

    End Sub


#End Region

#Region " AddSectionTokenValue "

    ''' <summary>
    ''' Sets a token's replacement text on a section, overwriting any earlier value for the same
    ''' token so that repeated calls never add a duplicate key.
    ''' </summary>
    Private Sub AddSectionTokenValue(ByVal Section As DescriptionSection, _
        ByVal Token As String, ByVal Replacement As String)

        If Section Is Nothing = False Then

            Dim TokenList = Section.TokenReplacements

            If TokenList.ContainsKey(Token) = True Then

                TokenList(Token) = Replacement

            Else

                ' Add is reached only after ContainsKey has returned False, so it cannot fail on
                ' an existing key.
                TokenList.Add(Token, Replacement)

            End If

        End If

    End Sub

#End Region

#End Region

#Region " IncludeSectionItem "

    ''' <summary>
    ''' Turns a TRUE/FALSE string into visibility for every item named ItemName in the section, in
    ''' any case, so "true" or "False" work too.
    ''' </summary>
    Private Sub IncludeSectionItem(ByVal Section As DescriptionSection, ByVal IncludeValue As String, ByVal ItemName As String)

        ' Always convert inputs to upper case for easy comparison
        IncludeValue = IncludeValue.ToUpper()

        ' A nullable Boolean keeps three states: any string other than TRUE or FALSE, such as
        ' "YES" or an empty string, leaves the items untouched rather than hiding them.
        Dim IncludeBool As Boolean? = Nothing
        If IncludeValue = "TRUE" Then
            IncludeBool = True
        ElseIf IncludeValue = "FALSE" Then
            IncludeBool = False
        End If

        If IncludeBool IsNot Nothing Then
            For Each curItm In Section.Segments.GetItemsByName(ItemName)
                curItm.Visible = CBool(IncludeBool)
            Next
        End If

    End Sub

#End Region

#Region " FormatSectionItem "

    ''' <summary>
    ''' Replaces the display text of each named item whose ValueID equals ValueIDCheck. Items with
    ''' another ValueID keep their text, so one row renames a single answer. For example,
    ''' ValueIDCheck "12" renames only the item whose ValueID is "12".
    ''' </summary>
    Private Sub FormatSectionItem(ByVal Section As DescriptionSection, ByVal ItemName As String, ByVal ValueIDCheck As String, ByVal NewValueDisplay As String)
        'most common use is for Mull Answers

        For Each curItm In Section.Segments.GetItemsByName(ItemName)
            If curItm.ValueID = ValueIDCheck Then
                curItm.ValueDisplay = NewValueDisplay
            End If
        Next


    End Sub

#End Region

#Region " ApplyItemFormattingForFullDescription "

    ''' <summary>
    ''' Applies each ItemTable row to its description. Attr1 names the section, Attr2 is the
    ''' command, Attr3 names the item with an optional ":ValueID" suffix, and AttrValue is the new
    ''' value. Rows whose section is not found are skipped.
    ''' </summary>
    Private Sub ApplyItemFormattingForFullDescription(ByVal SourceDescription As Description)

        For Each curRow In SourceDescription.ItemTable
            Dim bHandled As Boolean = False
            Dim secFound As DescriptionSection = Nothing
            ' The command is upper-cased once so that each Select Case below matches whatever case
            ' the table uses; sValue keeps its original case because it often becomes display
            ' text.
            Dim sTable As String = curRow.Attr2.ToUpper
            Dim sValue As String = curRow.AttrValue

            secFound = SourceDescription.Sections.GetSectionByName(curRow.Attr1)
            If secFound Is Nothing = False Then
                ' These commands rename answers of fixed items (grille application, grille
                ' pattern, mull type, mull answer, mull option), with Attr3 used as the ValueID to
                ' match rather than as an item name.
                Select Case sTable

                    Case TABLE_ITEM_COMMAND_GRILLE_APP_NAME
                        bHandled = True
                        FormatItem(secFound, "GrilleApp", curRow.Attr3, sValue)

                    Case TABLE_ITEM_COMMAND_GRILLE_PATTERN_NAME
                        bHandled = True
                        FormatItem(secFound, "GrillePattern", curRow.Attr3, sValue)

                    Case TABLE_ITEM_COMMAND_MULL_TYPES
                        bHandled = True
                        FormatItem(secFound, ITEM_KEY_MULL_TYPE, curRow.Attr3, sValue)

                    Case TABLE_ITEM_COMMAND_MULL_ANSWER_NAME
                        bHandled = True
                        FormatSectionItem(secFound, "MullValue", curRow.Attr3, curRow.AttrValue)

                    Case TABLE_ITEM_COMMAND_MULL_OPTION_DISPLAY
                        bHandled = True
                        FormatItem(secFound, ITEM_KEY_MULL_OPTION, curRow.Attr3, sValue)

                End Select

                'the remaining commands will use the program section and the value, if you have ITEMVALUE:ANSWER i expect many condesnation rows
                If bHandled = False Then
                    Dim ValueID As String = String.Empty
                    Dim curSegID As String = String.Empty

                    Dim Pieces() As String
                    ' Empty pieces are dropped, so "Width:36" gives item "Width" and ValueID "36",
                    ' "Width" gives item "Width" with an empty ValueID, and ":36" gives item "36".
                    ' Three or more pieces leave both names empty.
                    Pieces = curRow.Attr3.Split(New String() {":"}, StringSplitOptions.RemoveEmptyEntries)

                    If Pieces.Length = 1 Then
                        curSegID = Pieces(0)
                    ElseIf Pieces.Length = 2 Then
                        curSegID = Pieces(0)
                        ValueID = Pieces(1)
                    Else
                        ' ignore invalid string values
                    End If

                    ' Every item with this name in any segment of the section gets the same
                    ' change, so one row can format an item that repeats across several segments.
                    For Each curSeg In secFound.Segments.GetItemsByName(curSegID)
                        Select Case sTable

                            Case "DISPLAYFORMAT"
                                ' Display format values are compared upper-cased, and an
                                ' unrecognised format leaves DisplayType unchanged.
                                Select Case sValue.ToUpper
                                    Case DISPLAY_FORMAT_KEY_AND_VALUE
                                        curSeg.DisplayType = ItemDisplayType.KeyAndValue
                                    Case DISPLAY_FORMAT_KEY_ONLY
                                        curSeg.DisplayType = ItemDisplayType.KeyOnly
                                    Case DISPLAY_FORMAT_VALUE_ONLY
                                        curSeg.DisplayType = ItemDisplayType.ValueOnly
                                End Select
                            Case "DELIMITER"
                                ' The delimiter is stored exactly as given, spaces and case
                                ' included.
                                curSeg.Delimeter = sValue

                            ' Only TRUE or FALSE, in any case, change visibility; any other text
                            ' is ignored.
                            Case TABLE_ITEM_COMMAND_ITEM_VISIBLE
                                Select Case sValue.ToUpper
                                    Case "TRUE"
                                        curSeg.Visible = True
                                    Case "FALSE"
                                        curSeg.Visible = False
                                    Case Else
                                        ' invalid value- ignore it
                                End Select

                            Case "DIMENSIONNAME", "QUESTIONNAME", TABLE_ITEM_COMMAND_ITEM_KEY_DISPLAY
                                curSeg.KeyDisplay = sValue

                            Case "DIMENSIONANSWERNAME", "QUESTIONANSWERNAME", TABLE_ITEM_COMMAND_ITEM_VALUE_DISPLAY
                                ' Answer renames need the item's ValueID to equal the ValueID
                                ' after the colon in Attr3. A row without a colon therefore only
                                ' matches items whose ValueID is empty.
                                If curSeg.ValueID = ValueID Then

                                    curSeg.ValueDisplay = sValue
                                End If

                            Case "DIMENSIONANSWERDISPLAY", TABLE_ITEM_COMMAND_QUESTION_ANSWER_DISPLAY, TABLE_ITEM_COMMAND_ITEM_KEY_AND_VALUE_DISPLAY
                                If curSeg.ValueID = ValueID Then

                                    ' The value must hold exactly one "=". For example, "Width =
                                    ' 36 in" becomes key "Width" and value "36 in" after trimming,
                                    ' while "a=b=c" splits into three parts and is ignored.
                                    Dim Displays As String() = sValue.Split(New Char() {"="c})

                                    If Displays.Length = 2 Then
                                        Dim sKeyDisplay As String = Displays(0)
                                        Dim sValueDisplay As String = Displays(1)
                                        curSeg.KeyDisplay = sKeyDisplay.Trim
                                        curSeg.ValueDisplay = sValueDisplay.Trim
                                    Else
                                        ' Invalid input- off track somewhere
                                    End If

                                End If

                            Case "ITEMPREFIX"
                                curSeg.ItemPrefix = sValue
                            Case "ITEMSUFFIX"
                                curSeg.ItemSuffix = sValue

                            ' Question-answer and item-value affixes share the same
                            ' ValuePrefix/ValueSuffix properties, and the key commands below
                            ' likewise share KeyPrefix/KeySuffix.
                            Case TABLE_ITEM_COMMAND_QUESTION_ANSWER_PREFIX, TABLE_ITEM_COMMAND_ITEM_VALUE_PREFIX
                                curSeg.ValuePrefix = sValue

                            Case TABLE_ITEM_COMMAND_QUESTION_ANSWER_SUFFIX, TABLE_ITEM_COMMAND_ITEM_VALUE_SUFFIX

                                curSeg.ValueSuffix = sValue
                            Case TABLE_ITEM_COMMAND_ITEM_KEY_PREFIX, TABLE_ITEM_COMMAND_QUESTION_PREFIX
                                curSeg.KeyPrefix = sValue
                            Case TABLE_ITEM_COMMAND_ITEM_KEY_SUFFIX, TABLE_ITEM_COMMAND_QUESTION_SUFFIX
                                curSeg.KeySuffix = sValue


                            Case TABLE_ITEM_COMMAND_IGNORE_BLANK_ANSWERS

                                Select Case sValue.ToUpper
                                    Case "TRUE"
                                        ' When true, this forces the system to ignore answers, so the "Show Blank Value" must be false!
                                        curSeg.ShowBlankValue = False
                                    Case "FALSE"
                                        curSeg.ShowBlankValue = True
                                    Case Else
                                        ' ignore invalid content
                                End Select


                            Case TABLE_ITEM_COMMAND_IGNORE_QUESTION_VISIBILITY
                                ' This command can only force an item visible. FALSE or any other
                                ' value leaves visibility as an earlier row or helper set it.
                                If sValue.ToUpper = "TRUE" Then
                                    curSeg.Visible = True
                                End If

                            ' Sets whether the item ends its line; only TRUE or FALSE are acted
                            ' on.
                            Case "ENDSLINE"

                                Select Case sValue.ToUpper
                                    Case "TRUE"
                                        curSeg.EndOfLine = True
                                    Case "FALSE"
                                        curSeg.EndOfLine = False
                                    Case Else
                                        ' Ignore invalid content
                                End Select

                            Case "ROUNDVALUES"
                                ' Always convert inputs to upper case for easy comparison
                                Select Case sValue.ToUpper
                                    Case "TRUE"
                                        curSeg.RoundValues = True
                                    Case "FALSE"
                                        curSeg.RoundValues = False
                                    Case Else
                                        ' Ignore invalid content
                                End Select

                            Case "REPORTASDECIMAL"
                                ' Always convert inputs to upper case for easy comparison
                                Select Case sValue.ToUpper
                                    Case "TRUE"
                                        curSeg.ReportAsDecimal = True
                                    Case "FALSE"
                                        curSeg.ReportAsDecimal = False
                                    Case Else
                                        ' Ignore invalid content
                                End Select

                            Case "ROUNDINGTOLERANCE"
                                Dim fValue As Single
                                ' Parsing uses Single.TryParse with the current culture, so
                                ' "0.125" becomes 0.125 and a value that does not parse leaves the
                                ' tolerance unchanged.
                                If Single.TryParse(sValue, fValue) = True Then
                                    curSeg.RoundingTolerance = fValue
                                End If

                            Case TABLE_ITEM_COMMAND_ITEM_ORDER
                                Dim iOrder As Integer
                                ' The order must be a whole number: "3" sets Order to 3, while
                                ' "2.5" fails to parse and is ignored.
                                If Integer.TryParse(sValue, iOrder) = True Then
                                    curSeg.Order = iOrder
                                End If
                        End Select

                    Next

                End If

            End If

        Next


    End Sub

#End Region


#Region " FormatItem "

    ''' <summary>
    ''' Same matching rule as FormatSectionItem: only named items whose ValueID equals ValueIDCheck
    ''' get NewValueDisplay. It serves the grille and mull rows of
    ''' ApplyItemFormattingForFullDescription, where Attr3 is that ValueID.
    ''' </summary>
    Private Sub FormatItem(ByVal Section As DescriptionSection, ByVal ItemName As String, ByVal ValueIDCheck As String, ByVal NewValueDisplay As String)

        For Each curItm In Section.Segments.GetItemsByName(ItemName)

            If curItm.ValueID = ValueIDCheck Then

                curItm.ValueDisplay = NewValueDisplay

            End If

        Next

    End Sub

#End Region

End Class
