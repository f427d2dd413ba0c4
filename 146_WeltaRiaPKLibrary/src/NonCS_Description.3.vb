' Applies one rule-based action to the partial description held in m_oDescriptionObject.
' Visibility and inclusion commands are passed straight to ApplyShowOrHideAction. Every other
' action name first resolves a section name through GetSectionNameByTargetType, then edits that
' section, its item, or settings of the whole description. Most item-level actions fetch the item
' with GetPartialDescriptionItemBySectionName and do nothing when it returns Nothing, so the
' targeted section must already exist when the rule runs. Flag and number settings are read from
' ActionExtraInfo with TryParse, so unreadable text quietly becomes False or zero.
Option Explicit On 
Option Strict On

Imports WeltaRia.CommonLib

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary


#Region "Members of the NonCS Class."

#Region "Variables"

#End Region

#End Region

#Region "Constants Used to Help Parse the Partial Description Language"
    '*********************************************************************
#End Region

#Region "Rule Based Actions"

    ''' <summary>
    ''' Applies a single rule based action to the partial description.
    ''' </summary>
    Protected Sub ApplyRuleBasedAction(ByVal TargetType As String, ByVal QGName As String, ByVal QuestionName As String, ByVal AnswerName As String, ByVal ActionName As String, ByVal ActionExtraInfo As String, ByVal RuleOrder As Integer, ByVal RuleID As Integer)

        ' The outer Select splits actions into two groups: ones that need no section name resolved
        ' here, and ones that edit a section or item found by name.
        Select Case ActionName
            ' Every command in this list gets the unmodified arguments, including RuleOrder and
            ' RuleID, and none of them reaches the section-name lookup below.
            Case PARTIAL_DESCRIPTION_SHOW_ITEM, PARTIAL_DESCRIPTION_HIDE_ITEM, PARTIAL_DESCRIPTION_SHOW_ITEM_IF_VISIBLE, _
                 TABLE_SECTION_COMMAND_INCLUDE_SERIES, TABLE_SECTION_COMMAND_INCLUDE_PRODUCT_TYPE, TABLE_SECTION_COMMAND_INCLUDE_BASE_PRODUCT_TYPE, _
                 TABLE_SECTION_COMMAND_INCLUDE_SHAPE, TABLE_SECTION_COMMAND_INCLUDE_PRODUCT_CONFIG, TABLE_ITEM_COMMAND_GRILLE_APP_NAME, _
                 TABLE_ITEM_COMMAND_GRILLE_PATTERN_NAME, TABLE_SECTION_COMMAND_MULL_VALUE_DISPLAY, TABLE_SECTION_COMMAND_INCLUDE_MULL_ORIENTATION, _
                 TABLE_SECTION_COMMAND_INCLUDE_MULL_OPTION, TABLE_SECTION_COMMAND_INCLUDE_MULL_SIZE, TABLE_SECTION_COMMAND_INCLUDE_MULL_TYPE, _
                 TABLE_SECTION_COMMAND_INCLUDE_OA_SIZE, TABLE_SECTION_COMMAND_INCLUDE_OPERATION, TABLE_SECTION_COMMAND_INCLUDE_FACING

                ApplyShowOrHideAction(TargetType, QGName, QuestionName, AnswerName, ActionName, ActionExtraInfo, RuleOrder, RuleID)

            Case Else
                ' The name is resolved once for all remaining actions; the new-line case replaces
                ' it with its own generated name, and the token and operation cases ignore it in
                ' favour of fixed section names.
                Dim sSectionName As String = GetSectionNameByTargetType(TargetType, QGName, QuestionName, ActionName, ActionExtraInfo, RuleID)

                Select Case ActionName
                    Case PARTIAL_DESCRIPTION_STATIC_TEXT_COMMAND
                        ' A section is created only when none with this name exists yet, so a
                        ' later static-text rule that resolves to the same name is ignored rather
                        ' than appended; the section and its text item both take RuleOrder as
                        ' their order.
                        If Not m_oDescriptionObject.Sections.ContainsKey(sSectionName) Then
                            Dim oSection As New DescriptionSection(sSectionName, sSectionName, RuleOrder)
                            oSection.AddStaticTextItem(ActionExtraInfo, RuleOrder)
                            m_oDescriptionObject.Sections.Add(oSection)
                        End If

                    ' A new line becomes its own section holding one value-only item whose value
                    ' is a single space and which ends the line, so it adds a break without
                    ' visible key text.
                    Case PARTIAL_DESCRIPTION_COMMAND_NEW_LINE
                        Dim oItem As New DescriptionItem()
                        oItem.Order = RuleOrder
                        oItem.Visible = True
                        oItem.EndOfLine = True
                        oItem.DisplayType = ItemDisplayType.ValueOnly
                        oItem.ValueDisplay = " "
                        oItem.KeyDisplay = "New Line"
                        ' The generated name depends only on the order, e.g. RuleOrder 12 gives
                        ' "NewLine_12", so two new-line rules with the same order produce one
                        ' section.
                        sSectionName = "NewLine_" & RuleOrder.ToString()
                        If Not m_oDescriptionObject.Sections.ContainsKey(sSectionName) Then
                            Dim oSection As New DescriptionSection(sSectionName, sSectionName, RuleOrder)
                            oSection.AddItem(sSectionName, SegmentKeyType.Text, oItem)
                            ' This assumes AddItem has created at least one segment, because index
                            ' 0 is read directly to mark the first segment's key as text.
                            oSection.Segments(0).KeyType = SegmentKeyType.Text
                            m_oDescriptionObject.Sections.Add(oSection)
                        End If

                    Case "DELIMITER"
                        ' From here on, each item setting changes only the item returned for the
                        ' resolved section, and is skipped when no such item exists.
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.Delimeter = ActionExtraInfo
                        End If

                    Case "ITEMPREFIX"
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.ItemPrefix = ActionExtraInfo
                        End If

                    Case "ITEMSUFFIX"
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.ItemSuffix = ActionExtraInfo
                        End If

                    Case TABLE_ACTION_KEY_DISPLAY
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.KeyDisplay = ActionExtraInfo
                        End If

                    Case TABLE_ACTION_KEY_PREFIX
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.KeyPrefix = ActionExtraInfo
                        End If

                    Case TABLE_ACTION_KEY_SUFFIX
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.KeySuffix = ActionExtraInfo
                        End If

                    Case TABLE_ACTION_KEY_VALUE_DISPLAY
                        ' Example: "Width = W" splits into "Width " and " W", which are trimmed to
                        ' "Width" and "W"; text with no "=" or with two or more "=" signs does not
                        ' give exactly two parts and is ignored.
                        Dim sKeyValue() As String = ActionExtraInfo.Split("="c)
                        If sKeyValue.Length = 2 Then
                            Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                            ' The pair is replaced only on an item whose KeyDisplay, ValueDisplay,
                            ' KeyID and ValueID are all set.
                            If oItem IsNot Nothing AndAlso oItem.KeyDisplay IsNot Nothing AndAlso oItem.ValueDisplay IsNot Nothing AndAlso oItem.KeyID IsNot Nothing AndAlso oItem.ValueID IsNot Nothing Then
                                ' An empty AnswerName applies the change to the item whatever its
                                ' answer; otherwise the item's ValueID must equal AnswerName
                                ' exactly, with case counting. AnswerName must not be Nothing
                                ' here, since Equals is called on it.
                                If AnswerName.Equals("") OrElse (oItem.ValueID IsNot Nothing AndAlso oItem.ValueID.Equals(AnswerName)) Then
                                    Dim sKey As String = sKeyValue(0)
                                    Dim sValue As String = sKeyValue(1)
                                    oItem.KeyDisplay = sKey.Trim()
                                    oItem.ValueDisplay = sValue.Trim()
                                End If
                            End If
                        End If

                    Case "REPORTASDECIMAL"
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            Dim bReportAsDecimal As Boolean = False
                            ' Boolean.TryParse accepts "True" or "False" in any letter case with
                            ' surrounding spaces; any other text leaves the flag False, which
                            ' clears the setting.
                            Boolean.TryParse(ActionExtraInfo, bReportAsDecimal)
                            oItem.ReportAsDecimal = bReportAsDecimal
                        End If

                    Case "ROUNDVALUES"
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            Dim bRoundValues As Boolean = False
                            Boolean.TryParse(ActionExtraInfo, bRoundValues)
                            oItem.RoundValues = bRoundValues
                        End If

                    Case "ROUNDINGTOLERANCE"
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            Dim sngTolerance As Single = 0.0F
                            ' Parsing with the invariant culture means "0.5" is read the same on
                            ' every machine locale; text that fails to parse sets the tolerance to
                            ' 0.
                            Single.TryParse(ActionExtraInfo, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, sngTolerance)
                            oItem.RoundingTolerance = sngTolerance
                        End If

                    Case TABLE_ACTION_SHOW_BLANK_VALUE
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            Dim bShowBlank As Boolean = False
                            Boolean.TryParse(ActionExtraInfo, bShowBlank)
                            oItem.ShowBlankValue = bShowBlank
                        End If

                    Case TABLE_ACTION_VALUE_DISPLAY
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing AndAlso oItem.ValueDisplay IsNot Nothing Then
                            ' This uses the same answer filter as the key and value pair above,
                            ' but only requires ValueDisplay to be already set.
                            If AnswerName.Equals("") OrElse (oItem.ValueID IsNot Nothing AndAlso oItem.ValueID.Equals(AnswerName)) Then
                                oItem.ValueDisplay = ActionExtraInfo
                            End If
                        End If

                    Case TABLE_ACTION_CUSTOM_ACTION
                        ' Neither lookup is checked, so the parameter object may carry a Nothing
                        ' section or item; CustomAction receives ActionExtraInfo together with the
                        ' description, its source, and whatever was found.
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
                        Dim oParam As New CustomDescriptionActionParam(m_oDescriptionObject, m_oDescriptionSource, oSection, oItem)
                        CustomAction(ActionExtraInfo, oParam)

                    Case TABLE_ACTION_VALUE_PREFIX
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.ValuePrefix = ActionExtraInfo
                        End If

                    Case TABLE_ACTION_VALUE_SUFFIX
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            oItem.ValueSuffix = ActionExtraInfo
                        End If

                    Case TABLE_ACTION_END_OF_LINE
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oItem IsNot Nothing Then
                            Dim bEndOfLine As Boolean = False
                            Boolean.TryParse(ActionExtraInfo, bEndOfLine)
                            oItem.EndOfLine = bEndOfLine
                        End If

                    Case "ALLENDLINES"
                        Dim bAllEndLines As Boolean = False
                        Boolean.TryParse(ActionExtraInfo, bAllEndLines)
                        ' This flag belongs to the whole description, not to the resolved section.
                        m_oDescriptionObject.AllEndLines = bAllEndLines

                    Case "REMOVEDUPLICATES"
                        Dim bRemoveDuplicates As Boolean = False
                        Boolean.TryParse(ActionExtraInfo, bRemoveDuplicates)
                        ' The flag is set only on sections that exist at this moment; sections
                        ' added by later rules keep their own default, so rule order matters.
                        For Each oSection As DescriptionSection In m_oDescriptionObject.Sections
                            oSection.CombineDuplicateSegments = bRemoveDuplicates
                        Next

                    Case TABLE_PARTIAL_DESCRIPTION_SECTION_DELIMITER
                        m_oDescriptionObject.SectionDelimeter = ActionExtraInfo

                    Case "DISPLAYFORMAT"
                        ' Key-and-value is the fallback, but it is applied only when
                        ' ActionExtraInfo matches one of the three known formats; any other text
                        ' leaves the item's display type unchanged.
                        Dim eDisplayType As ItemDisplayType = ItemDisplayType.KeyAndValue
                        Dim bValidFormat As Boolean = False
                        Select Case ActionExtraInfo
                            Case DISPLAY_FORMAT_KEY_AND_VALUE
                                bValidFormat = True
                            Case DISPLAY_FORMAT_KEY_ONLY
                                eDisplayType = ItemDisplayType.KeyOnly
                                bValidFormat = True
                            Case DISPLAY_FORMAT_VALUE_ONLY
                                eDisplayType = ItemDisplayType.ValueOnly
                                bValidFormat = True
                        End Select
                        If bValidFormat Then
                            Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                            If oItem IsNot Nothing Then
                                oItem.DisplayType = eDisplayType
                            End If
                        End If

                    Case TABLE_PARTIAL_DESCRIPTION_SETTING_LINE_LIMIT
                        Dim nLineLimit As Integer = -1
                        ' Integer.TryParse sets the value to 0 when parsing fails, replacing the
                        ' -1; because of the check below, "0", negative numbers and non-numeric
                        ' text all keep the current limit, while "40" sets it to 40.
                        Integer.TryParse(ActionExtraInfo, nLineLimit)
                        If nLineLimit > 0 Then
                            m_oDescriptionObject.LineLimit = nLineLimit
                        End If

                    Case TABLE_SECTION_COMMAND_SHOW_LOCATION_PREFIX
                        ' This section-level flag changes only when the section exists; a missing
                        ' section makes the rule do nothing.
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        Dim bShowPrefix As Boolean = False
                        Boolean.TryParse(ActionExtraInfo, bShowPrefix)
                        If oSection IsNot Nothing Then
                            oSection.ShowPrefix = bShowPrefix
                        End If

                    Case TABLE_ACTION_SHOW_PREFIX_ON_SINGLE_SEGMENT
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        Dim bShowPrefixOnSingle As Boolean = False
                        Boolean.TryParse(ActionExtraInfo, bShowPrefixOnSingle)
                        If oSection IsNot Nothing Then
                            oSection.ShowPrefixOnSingleSegment = bShowPrefixOnSingle
                        End If

                    Case "LOCATIONPREFIX"
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
                        Dim oItem As DescriptionItem = GetPartialDescriptionItemBySectionName(sSectionName)
                        If oSection IsNot Nothing Then
                            ' The prefix text is stored on the section; the matching segment-level
                            ' prefixes are edited separately by the modify-prefix action below.
                            oSection.SegmentPrefix = ActionExtraInfo
                        End If

                    Case TABLE_ACTION_MODIFY_PREFIX_TEXT
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
                        If oSection IsNot Nothing Then
                            ' AnswerName is the text to find and ActionExtraInfo the replacement,
                            ' applied to each segment's prefix in the section. Example: with
                            ' AnswerName "Left" and ExtraInfo "L", the prefix "Left Unit" becomes
                            ' "L Unit". AnswerName must not be empty, because String.Replace
                            ' throws on an empty search string, and every segment prefix must be
                            ' set.
                            Dim sOldText As String = AnswerName
                            Dim sNewText As String = ActionExtraInfo
                            For Each oSegment As DescriptionSegment In oSection.Segments
                                If oSegment.SegmentPrefix.Contains(sOldText) Then
                                    oSegment.SegmentPrefix = oSegment.SegmentPrefix.Replace(sOldText, sNewText)
                                End If
                            Next
                        End If

                    Case PARTIAL_DESCRIPTION_TOKEN_REPLACEMENT_DIMENSION
                        ' The two token-replacement actions ignore the resolved name and always
                        ' target the fixed overall-size or operation section, registering
                        ' ActionExtraInfo as the text for that section's delimiter token.
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OVERALL_SIZE_SECTION_NAME)
                        If oSection IsNot Nothing Then
                            oSection.AddTokenReplacement(OVERALL_SIZE_DELIMITER_TOKEN, ActionExtraInfo)
                        End If

                    Case PARTIAL_DESCRIPTION_TOKEN_REPLACEMENT_OPERATION
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME)
                        If oSection IsNot Nothing Then
                            oSection.AddTokenReplacement(OPERATION_DELIMITER_TOKEN, ActionExtraInfo)
                        End If

                    Case TABLE_SECTION_COMMAND_OPERATION_DISPLAY
                        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME)
                        If oSection IsNot Nothing Then
                            Dim sOldValue As String = AnswerName
                            Dim sNewValue As String = ActionExtraInfo
                            ' Only items named "Operation" inside the fixed operation section are
                            ' rewritten; ValueDisplay must be set on each of them for the split
                            ' below.
                            Dim lstItems As List(Of DescriptionItem) = oSection.Segments.GetItemsByName("Operation")
                            If lstItems.Count > 0 Then
                                For Each oItem As DescriptionItem In lstItems
                                    ' The value is split on the operation delimiter token, and an
                                    ' element is replaced only when it equals AnswerName as a
                                    ' whole. Example: elements "A" and "B" with AnswerName "B" and
                                    ' ExtraInfo "C" are joined back as "A" and "C" with the same
                                    ' token between them; part of an element is never replaced.
                                    Dim sOperations() As String = oItem.ValueDisplay.Split(New String() {OPERATION_DELIMITER_TOKEN}, StringSplitOptions.None)
                                    Dim bChanged As Boolean = False
                                    For i As Integer = 0 To sOperations.Length - 1
                                        If sOperations(i) = sOldValue Then
                                            sOperations(i) = sNewValue
                                            bChanged = True
                                        End If
                                    Next
                                    ' The value is written back only when something was replaced,
                                    ' so items with no match keep their original text.
                                    If bChanged Then
                                        oItem.ValueDisplay = String.Join(OPERATION_DELIMITER_TOKEN, sOperations)
                                    End If
                                Next
                            End If
                        End If

                    Case PARTIAL_DESCRIPTION_USE_VISUAL_INDICATOR
                        Dim bUseVisualIndicator As Boolean = False
                        Boolean.TryParse(ActionExtraInfo, bUseVisualIndicator)
                        ' This setting is kept in a class field rather than on the description
                        ' object, so it has no effect on sections or items in this method.
                        m_bUseVisualIndicatorForPrefix = bUseVisualIndicator
                End Select
        End Select

    End Sub

#End Region


End Class
