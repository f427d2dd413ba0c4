Imports ZALDETIA.CommonLibrary.GeneralMath
Imports System.Text

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

    Public Overridable Sub Desc_BuildCustomDescriptions(ByVal SourceCommon As VSACommon, ByVal DescriptionClass As clsDescription)
        Dim oD As clsCustomDescription
        Dim iTable As Integer
        Dim iItemCounter As Integer
        Dim Cmn As MIREVELCommon
        Dim sValue As String
        Dim dictVal As IDictionary(Of String, String)
        Dim sSavedAttrTblSetting As String, sTempValue As String, sNewValue As String
        For Each iTable In DescriptionClass.CustomDescriptionList.Keys
            oD = DescriptionClass.CustomDescriptionList(iTable)
            sValue = ""
            iItemCounter = 0

            ' Static Text Items
            dictVal = DataAccess.LookupAttributesByAttr1And2(PARTIAL_DESCRIPTION_STATIC_TEXT_SECTION_PREFIX_TEXT_ONLY,
                                                             "N/A", iTable)
            ' Only numeric keys become item numbers. Each key's value is added as static text with
            ' unit counter 1.
            For Each sKey As String In dictVal.Keys
                If Int32.TryParse(sKey, iItemCounter) Then
                    oD.AddItem(iItemCounter, dictVal(sKey), 1)
                End If
            Next

            Cmn = SourceCommon
            ' Cmn is used only for the sub unit display name. The original common is used when the
            ' first window has no SubUnitName.
            If Cmn.Windows.Count > 0 AndAlso Cmn.Windows(0).SubUnitName = String.Empty AndAlso DescriptionClass.OriginalCommon IsNot Nothing Then _
                Cmn = DescriptionClass.OriginalCommon

            ' Sub Unit Display Name
            If Cmn.Windows.Count > 0 AndAlso Cmn.Windows(0).SubUnitDisplayName <> String.Empty Then
                sValue = DataAccess.LookupAttribute("SubUnitName", "N/A",
                                                    "N/A", iTable.ToString)
                ' The attribute value is the item number. A blank or non-numeric value leaves the
                ' display name out.
                If Int32.TryParse(sValue, iItemCounter) Then
                    oD.AddItem(iItemCounter, Cmn.Windows(0).SubUnitDisplayName, 1)
                End If
            End If

            ' Product Header Info
            sSavedAttrTblSetting = DescriptionClass.AttrTableGroupSettings
            ' The group setting points at this table only while the header items are built, so the
            ' *Display overrides read this table. It must be restored before the next table.
            DescriptionClass.AttrTableGroupSettings = iTable.ToString
            sValue = SourceCommon.LookupAttribute(iTable, "IncludeOASize", "N/A",
                                                  "N/A")
            ' Each Include* attribute holds the item number for that header piece. A blank or
            ' non-numeric value omits the piece.
            If Integer.TryParse(sValue, iItemCounter) Then _
                oD.AddItem(iItemCounter, DescriptionClass.GetProductHeaderInfo("OASize"), 1)
            sValue = SourceCommon.LookupAttribute(iTable, "IncludeOperation", "N/A",
                                                  "N/A")
            If Integer.TryParse(sValue, iItemCounter) Then _
                oD.AddItem(iItemCounter, DescriptionClass.GetProductHeaderInfo("Operation"), 1)
            sValue = SourceCommon.LookupAttribute(iTable, "IncludeProductType", "N/A",
                                                  "N/A")
            If Integer.TryParse(sValue, iItemCounter) Then
                sTempValue = Desc_OverrideValues("ProductTypeDisplay",
                                                 DescriptionClass.GetProductHeaderInfo(ITEM_KEY_PRODUCT_TYPE),
                                                 EXTRA_FIELD_PREFIX, DescriptionClass, SourceCommon)
                sTempValue = AddSpacesBetweenUCaseSegments(sTempValue)
                oD.AddItem(iItemCounter, sTempValue, 1)
            End If
            sValue = SourceCommon.LookupAttribute(iTable, "IncludeSeries", "N/A",
                                                  "N/A")
            If Integer.TryParse(sValue, iItemCounter) Then
                sTempValue = Desc_OverrideValues("SeriesDisplay", DescriptionClass.GetProductHeaderInfo("Series"),
                                                 EXTRA_FIELD_PREFIX, DescriptionClass, SourceCommon)
                sTempValue = AddSpacesBetweenUCaseSegments(sTempValue)
                oD.AddItem(iItemCounter, sTempValue, 1)
            End If
            sValue = SourceCommon.LookupAttribute(iTable, "IncludeShape", "N/A",
                                                  "N/A")
            If Integer.TryParse(sValue, iItemCounter) Then
                sTempValue = Desc_OverrideValues("ShapeDisplay", DescriptionClass.GetProductHeaderInfo("Shape"),
                                                 EXTRA_FIELD_PREFIX, DescriptionClass, SourceCommon)
                sTempValue = AddSpacesBetweenUCaseSegments(sTempValue)
                oD.AddItem(iItemCounter, sTempValue, 1)
            End If

            DescriptionClass.AttrTableGroupSettings = sSavedAttrTblSetting

            ' An empty build leaves the stored descriptions untouched.
            If oD.Count > 0 Then
                sNewValue = oD.BuildDescription
                If Len(sNewValue) > 0 Then
                    If oD.StoreTo = LINE_ITEM_DESCRIPTION_FIELD_NAME Then
                        SourceCommon.ShortDescription = sNewValue
                    ElseIf oD.StoreTo = "LongDescription" Then
                        SourceCommon.LongDescription = sNewValue
                    Else
                        ' Any StoreTo other than the two description fields is stored as an extra
                        ' field named by StoreTo.
                        SourceCommon.ExtraFields.Add(New CommonLibrary.NameValue.clsNameValue(oD.StoreTo, sNewValue))
                    End If
                End If
            End If
        Next iTable
    End Sub

    ''' <summary>
    ''' Builds the ordered lookup keys for one window from the ProductLevel/Level rows. Each row
    ''' lists window properties joined by "::". E.g. "Series::Shape" with series "X100" and shape
    ''' Round gives "X100::Round".
    ''' </summary>
    Public Function GetDescAttrHierarchy(oW As AWindow, SourceCommon As MIREVELCommon) As List(Of String)
        Dim Key As String = "Default"
        Dim sHierarchyList As New List(Of String)
        Dim TempShortDescHierarchy As New SortedDictionary(Of Integer, String)
        Dim TempShortDescHierarchyKey As New StringBuilder
        Dim DelimiterString As String = "::"
        Dim intLevel As Integer = 1


        Dim attrs = DataAccess.LookupAttributesByAttr1And2("ProductLevel", "Level", Convert.ToInt32("12"))
        Dim iTemp As Integer
        For Each sKey As String In attrs.Keys
            iTemp = 0
            ' The numeric attribute key sets the search order. Keys that parse to the same number,
            ' e.g. "1" and "01", make Add throw.
            If Int32.TryParse(sKey, iTemp) Then
                ' ShortDesc Array
                TempShortDescHierarchyKey = New StringBuilder
                ' RemoveEmptyEntries means "Series::::Shape" yields two tokens, not three.
                Dim sTempArray() As String = attrs(sKey).Split(New String() {DelimiterString},
                                                               StringSplitOptions.RemoveEmptyEntries)
                ' Combine the values of all entries defined in the attribute, separated by the delimiter
                For Each item As String In sTempArray
                    Dim sValue As String = ""
                    ' Token names match case-insensitively. Unknown tokens give an empty value and
                    ' are skipped.
                    Select Case item.ToUpper
                        Case "SERIES"
                            sValue = oW.SeriesName
                            Exit Select
                        Case "PRODUCTTYPE"
                            sValue = oW.ProductType.ToString
                            Exit Select
                        Case "BASEPRODUCTTYPE"
                            sValue = oW.BaseProductType.ToString
                            Exit Select
                        Case "SHAPE"
                            sValue = oW.Shape.ToString
                            Exit Select
                        Case "CONFIGURATION"
                            sValue = oW.ProductConfiguration.ToString
                            Exit Select
                    End Select
                    ' Blank values are skipped, so the key never holds empty segments or doubled
                    ' delimiters.
                    If Len(sValue.Trim) > 0 Then
                        If TempShortDescHierarchyKey.Length > 0 Then
                            TempShortDescHierarchyKey.Append(DelimiterString)
                            TempShortDescHierarchyKey.Append(sValue)
                        Else
                            TempShortDescHierarchyKey.Append(sValue)
                        End If
                    End If
                Next
                ' A level where no token resolved adds no key.
                If TempShortDescHierarchyKey.Length > 0 Then TempShortDescHierarchy.Add(iTemp,
                                                                                        TempShortDescHierarchyKey.ToString)
            End If
        Next
        ' Key 999 is reserved for Default. An attribute level keyed 999 makes Add throw on the
        ' duplicate key, and levels above 999 sort after Default.
        TempShortDescHierarchy.Add(999, "Default")
        For Each oKey As Integer In TempShortDescHierarchy.Keys
            sHierarchyList.Add(TempShortDescHierarchy(oKey))
        Next
        Return sHierarchyList
    End Function

    ''' <summary>
    ''' Returns the first non-blank trimmed value found, trying keys in order. Returns "" when Keys
    ''' is empty or nothing matches.
    ''' </summary>
    Public Function HierarchyTableLookup(ByVal Keys As List(Of String), ByVal iTable As Integer, ByVal Attr2 As String,
                                         ByVal Attr3 As String, ByVal SourceCommon As MIREVELCommon) As String
        Dim counter As Integer = 0
        Dim sValue As String = ""
        While counter < Keys.Count AndAlso sValue = ""
            sValue = SourceCommon.LookupAttribute(iTable, Keys(counter), Attr2, Attr3).Trim()
            counter += 1
        End While
        Return sValue
    End Function

    Public Sub AddQuestionToCustomDescription(ByVal DescriptionClass As clsDescription, ByVal GroupName As String, ByVal oW As AWindow, ByVal oQ As Question, ByVal SourceCommon As MIREVELCommon, ByVal WindowCounter As Integer)
        Dim iTable As Integer
        Dim iItem As Integer
        Dim sItemNum As String
        Dim bAdd As Boolean
        Dim iShowDimension As Integer
        Dim sSavedAttrTblSetting As String
        Dim OAttrList As List(Of String)
        Dim sAnswerDisplay As String
        Dim sFirstTableEntry As String
        Dim sAnsDispResult As String

        For Each iTable In DescriptionClass.CustomDescriptionList.Keys
            ' KeysList must already hold an entry for oW, or the Dictionary indexer throws
            ' KeyNotFoundException.
            sItemNum = HierarchyTableLookup(KeysList(oW), iTable, GroupName, oQ.BackendName, SourceCommon)
            ' A non-numeric or blank item number means this table does not describe the question,
            ' so the table is skipped.
            If Integer.TryParse(sItemNum, iItem) Then
                OAttrList = KeysList(oW)
                sAnswerDisplay = ""
                iShowDimension = 0
                bAdd = False
                sSavedAttrTblSetting = DescriptionClass.AttrTableOptionSettings
                ' The option setting is switched so Desc_OverrideValues option fields, such as
                ' IgnoreQuestionVisibility, read this table. It is put back below for the next
                ' table.
                DescriptionClass.AttrTableOptionSettings = iTable.ToString
                ' Or does not short-circuit, so the IgnoreQuestionVisibility lookup runs for every
                ' question, visible or not. A question is described when it is visible, when it is
                ' manually required, or when the option table says TRUE (trimmed and compared
                ' case-insensitively).
                If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.MANUALLY_REQUIRED_ON Or Desc_OverrideValues("IgnoreQuestionVisibility", "N/A", oQ.BackendName, DescriptionClass, SourceCommon).Trim.ToUpper = "TRUE" Then
                    Dim sAnswerQuestionName As String = ""
                    Dim sAnswerDimensionName As String = ""
                    ' The last ByRef argument is Nothing, so the display text is discarded.
                    ' sAnswerDimensionName receives the answer backend name.
                    GetQuestionAndAnswerLookupValues(oQ, sAnswerQuestionName, sAnswerDimensionName, Nothing)
                    ' Returns the first hierarchy key whose table rows mention this question or
                    ' answer, or empty when none match.
                    sFirstTableEntry = GetFirstTableEntry(OAttrList, iTable, sAnswerQuestionName, sAnswerDimensionName)
                    sAnsDispResult = Desc_Question_AnswerDisplay(oQ, SourceCommon, sFirstTableEntry, DescriptionClass, Nothing)
                    DescriptionClass.CustomDescriptionList(iTable).AddItem(iItem, sAnsDispResult, WindowCounter)
                End If
                DescriptionClass.AttrTableOptionSettings = sSavedAttrTblSetting
            End If
        Next iTable
    End Sub

    ''' <summary>
    ''' GlassLocation must not be Nothing, since its Length is read. Each GrilleInfo key is looked
    ''' up as Attr1, and a numeric value is its item number.
    ''' </summary>
    Public Overridable Sub AddGrilleDataToCustomDescription(ByVal DescriptionClass As clsDescription,
                                                           ByVal SourceWindow As AWindow,
                                                           ByVal SourceCommon As MIREVELCommon,
                                                           ByVal GrilleInfo As Dictionary(Of String, String),
                                                           ByVal UnitCounter As Integer,
                                                           ByVal GlassLocation As String)
        Dim sPrefix As String = String.Empty
        If GlassLocation.Length > 0 Then
            sPrefix = GlassLocation + " "
        End If
        Dim iTable As Integer
        Dim sTable As String
        Dim oD As clsCustomDescription
        Dim iItemCounter As Integer
        Dim sValue As String, sString As String
        Dim sFieldPrefix As String
        For Each iTable In DescriptionClass.CustomDescriptionList.Keys
            oD = DescriptionClass.CustomDescriptionList(iTable)
            sTable = iTable.ToString
            For Each oKV As KeyValuePair(Of String, String) In GrilleInfo
                sValue = SourceCommon.LookupAttribute(sTable, oKV.Key, "N/A", "N/A")
                If sValue <> String.Empty Then
                    If Int32.TryParse(sValue, iItemCounter) Then
                        sString = String.Empty
                        Select Case oKV.Key
                            Case "GrillePattern", "GrilleApp"
                                ' The display text comes from the "<Key>Display" row whose Attr3
                                ' is the raw value, and falls back to the raw value.
                                sFieldPrefix = SourceCommon.LookupAttribute(sTable, oKV.Key + "Display", "N/A", oKV.Value)
                                If sFieldPrefix = String.Empty Then sFieldPrefix = oKV.Value
                                Dim sFormat As String = DISPLAY_FORMAT_KEY_AND_VALUE
                                Dim sTblFormat As String = SourceCommon.LookupAttribute(sTable, oKV.Key, "DisplayFormat", "N/A").Trim.ToUpper
                                ' Any format other than the two constants leaves sString empty,
                                ' and an empty item is still added.
                                If sTblFormat <> String.Empty Then sFormat = sTblFormat
                                Select Case sFormat
                                    Case DISPLAY_FORMAT_KEY_AND_VALUE
                                        ' E.g. GlassLocation "Exterior" with display "Colonial"
                                        ' gives "Exterior <spaced key> = Colonial".
                                        sString = sPrefix + AddSpacesBetweenUCaseSegments(oKV.Key) + KEY_VALUE_DELIMITER + sFieldPrefix
                                    Case DISPLAY_FORMAT_VALUE_ONLY
                                        sString = sPrefix + sFieldPrefix
                                End Select
                                oD.AddItem(iItemCounter, sString, UnitCounter)
                            Case Else
                                oD.AddItem(iItemCounter, sPrefix + oKV.Value, UnitCounter)
                        End Select
                    End If
                End If
            Next
        Next iTable
    End Sub

    ''' <summary>
    ''' Keys are tried in hierarchy order and the first key with a matching row wins. AnswerDisplay
    ''' rows match "question:answer", e.g. question "Color" with answer "White" matches Attr3
    ''' "Color:White".
    ''' </summary>
    Private Function GetFirstTableEntry(ByVal oAttrList As List(Of String), ByVal iTable As Integer, ByVal sQues As String, ByVal sAnswer As String) As String
        For Each sKey As String In oAttrList
            Dim oAttributes As IReadOnlyList(Of FullAttributeRecord) = DataAccess.LookupAttributesByAttr1(iTable, sKey)
            If oAttributes IsNot Nothing AndAlso oAttributes.Count > 0 Then
                For Each oAR As FullAttributeRecord In oAttributes
                    Select Case oAR.Attr2
                        Case "DisplayFormat", "DimensionName", "QuestionName"
                            If oAR.Attr3 = sQues Then Return sKey
                        Case "DimensionAnswerDisplay", "QuestionAnswerDisplay"
                            If oAR.Attr3 = sQues + ":" + sAnswer Then Return sKey
                        Case "DimensionAnswerName", "QuestionAnswerName"
                            If oAR.Attr3 = sAnswer Then Return sKey
                    End Select
                Next
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Question types other than FLOAT, ENUM, STRING and TEXTBOX leave the ByRef outputs as the
    ''' caller passed them.
    ''' </summary>
    Private Sub GetQuestionAndAnswerLookupValues(ByVal oQ As Question, ByRef QuestionName As String, ByRef AnswerName As String, ByRef AnswerDisplay As String)
        'Default to current question value (in case we have a float)
        QuestionName = oQ.BackendName
        Select Case oQ.QuestionType
            Case QuestionTypes.FLOAT
                'For floats we look up on the current value
                AnswerName = oQ.CurrentFloatValue.ToString
                AnswerDisplay = oQ.CurrentFloatValue.ToString
            ' ENUM without a current answer falls back to the float value, like FLOAT.
            Case QuestionTypes.ENUM
                If oQ.CurrentAnswer IsNot Nothing Then
                    If Len(oQ.CurrentAnswer.StringValue) > 0 Then
                        ' Note:  For QuestionType = ENUM, ParadigmPlus.Dimension always precede any 1 or 2 found in the StringValue property.
                        '        Attr4 - Start of Combination Dimension
                        '        Attr2 - 1: Combination Start Dimension
                        '        Attr2 - 2: Combination End Dimension
                        ' Ex: StringValue = 1/16
                        '     Dimension = 1
                        '     StringValue = "", i.e. no value for enumQuestions.DisplayName(iCounter), "0"
                        AnswerName = oQ.CurrentAnswerBackendName
                        AnswerDisplay = oQ.CurrentAnswer.StringValue
                    Else
                        ' This is used to account for dimension only questions that have a combination defined in Attribute table entries
                        ' with a CombinationPosition set to a non-1 value.
                        AnswerName = oQ.CurrentAnswerBackendName
                        AnswerDisplay = oQ.CurrentAnswer.DisplayName
                    End If
                Else
                    ' This happens when a parameter dimension (dimension in-line group matching an option logic group in a dataset)
                    ' is executed. Parameter dimensions like this one have a current value but no current answer object in VSA,
                    ' which is abstracted into the parent Dimension object hierarchy.
                    AnswerName = oQ.CurrentFloatValue.ToString
                    AnswerDisplay = oQ.CurrentFloatValue.ToString
                End If
            Case QuestionTypes.STRING
                AnswerName = oQ.CurrentAnswerBackendName
                AnswerDisplay = oQ.CurrentStringValue.ToString
            Case QuestionTypes.TEXTBOX
                AnswerName = oQ.CurrentAnswerBackendName
                AnswerDisplay = oQ.CurrentStringValue
        End Select
    End Sub

    ''' <summary>
    ''' A TEXTBOX with no current answer, and any type not listed, leaves sDimensionAnswer and
    ''' sAnswerDisplay unchanged.
    ''' </summary>
    Private Sub GetDimensionAndAnswerLookupValues(ByVal oD As Dimension, ByRef sDimensionName As String, ByRef sDimensionAnswer As String, ByRef sAnswerDisplay As String)
        sDimensionName = oD.BackendName
        Select Case oD.QuestionType
            Case QuestionTypes.FLOAT
                'For floats we look up on the current value
                sDimensionAnswer = oD.Value.ToString
                sAnswerDisplay = oD.Value.ToString
            Case QuestionTypes.ENUM
                If oD.CurrentAnswer IsNot Nothing Then
                    If Len(oD.CurrentAnswer.StringValue) > 0 Then
                        ' Note:  For QuestionType = ENUM, ParadigmPlus.Dimension always precede any 1 or 2 found in the StringValue property.
                        '        Attr4 - Start of Combination Dimension
                        '        Attr2 - 1: Combination Start Dimension
                        '        Attr2 - 2: Combination End Dimension
                        ' Ex: StringValue = 1/16
                        '     Dimension = 1
                        '     StringValue = "", i.e. no value for enumDimensions.DisplayName(iCounter), "0"
                        sDimensionAnswer = oD.CurrentAnswer.BackendName
                        sAnswerDisplay = oD.CurrentAnswer.StringValue
                    Else
                        ' This is used to account for dimension only questions that have a combination defined in Attribute table entries
                        ' with a CombinationPosition set to a non-1 value.
                        sDimensionAnswer = oD.CurrentAnswer.BackendName
                        sAnswerDisplay = oD.CurrentAnswer.DisplayName
                    End If
                Else
                    ' This happens when a parameter dimension (dimension in-line group matching an option logic group in a dataset)
                    ' is executed. Parameter dimensions like this one have a current value but no current answer object in VSA,
                    ' which is abstracted into the parent Dimension object hierarchy.
                    sDimensionAnswer = oD.Value.ToString
                    sAnswerDisplay = oD.Value.ToString
                End If
            Case QuestionTypes.TEXTBOX
                If oD.CurrentAnswer IsNot Nothing Then
                    sDimensionAnswer = oD.CurrentAnswer.BackendName
                    sAnswerDisplay = oD.CurrentAnswer.DisplayName
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Field picks the table setting (overall, group or option) and the Attr1 to Attr3 keys. By
    ''' default Attr1 is sTableKey, Attr2 is Field and Attr3 is "N/A".
    ''' </summary>
    Public Overridable Function Desc_OverrideValues(ByVal Field As String, ByVal OrigValue As String,
                                                    ByVal sTableKey As String, ByVal DescriptionClass As clsDescription,
                                                    ByVal SourceCommon As VSACommon, Optional ByVal Source As Object = Nothing) _
        As String

        Dim sValue As String = OrigValue
        Dim sTableSetting As String = Nothing
        Dim sLookupAttrValue1 As String = sTableKey
        Dim sLookupAttrValue2 As String = Field
        Dim sLookupAttrValue3 As String = "N/A"


        Select Case Field
            Case "HeaderAccentCharacters", "LineFeedCount"
                If DescriptionClass IsNot Nothing Then
                    ' This is the official way if the DescriptionClass is at hand.
                    ' This gives access to the client's attribute table design via the DescriptionClass.
                    sTableSetting = DescriptionClass.AttrTableOverallSettings
                Else
                    ' HACK:
                    ' The client designated attr table stuff is not flexible. Some clients have pre-built
                    ' (or partially pre-built) descriptions with DescriptionClass = Nothing, where the
                    ' description string returned from Desc_Piece_BuildProductDescription is treated as a
                    ' partial description and more text is added to the end.
                    ' In those cases the Header info HeaderAccentCharacters and LineFeedCount in
                    ' Desc_OverrideValues(...) would see a null DescriptionClass and not find the
                    ' sTableSetting for Header Values in the client attr tbl.
                    ' Instead the legacy table setting 12 is used.
                    sTableSetting = "12"
                End If
                ' Header fields are keyed by the field name alone, independent of sTableKey.
                sLookupAttrValue1 = Field
                sLookupAttrValue2 = "N/A"
                sLookupAttrValue3 = "N/A"
            Case "HeaderDisplayName", "LocationPrefix", "OperationDelimiter", "DimensionSeparator", "FractionTolerance",
                 "MullValueType"
                If DescriptionClass IsNot Nothing Then
                    sTableSetting = DescriptionClass.AttrTableGroupSettings
                Else
                    sTableSetting = "13"
                End If
            Case "OperationAnswer", "SeriesDisplay", "ProductTypeDisplay", "ShapeDisplay"
                If DescriptionClass IsNot Nothing Then
                    sTableSetting = DescriptionClass.AttrTableGroupSettings
                Else
                    sTableSetting = "13"
                End If
                ' Attr3 is the original value, so each value can carry its own display override.
                sLookupAttrValue3 = OrigValue
            Case "DimensionName", "DimensionAnswerName", "DimensionAnswerDisplay", "QuestionName", "QuestionAnswerName",
                 "QuestionAnswerDisplay", "GrilleAppName", "GrillePatternName", "MullTypes", "DisplayFormat",
                 "QuestionPrefix", "QuestionAnswerPrefix", "QuestionSuffix", "QuestionAnswerSuffix",
                 "IgnoreBlankAnswers", "IgnoreQuestionVisibility", "EndsLine", "MullAnswerName", "MullOptionDisplay"
                If DescriptionClass IsNot Nothing Then
                    sTableSetting = DescriptionClass.AttrTableOptionSettings
                Else
                    sTableSetting = "14"
                End If
                sLookupAttrValue3 = OrigValue
        End Select

        ' Fields not listed above leave sTableSetting Nothing, and Len(Nothing) is 0, so they
        ' return OrigValue with no lookup.
        If Len(sTableSetting) > 0 Then
            'Get rid of attribute leading and trailing spaces

            Dim sTemp As String = Desc_LookupAttribute(SourceCommon, sLookupAttrValue1,
                                                       sLookupAttrValue2, sLookupAttrValue3,
                                                       sTableSetting)

            Select Case Field
                Case "IgnoreBlankAnswers"
                    ' Only the exact text "True" yields "True". Any other non-blank table text is
                    ' copied into sValue further down, so only a blank value ends as Nothing.
                    If sTemp = "True" Then
                        sValue = "True"
                    Else
                        sValue = Nothing
                    End If
                Case "FractionTolerance"
                    Dim bValue As Boolean = True
                    ' Spaces are removed first, e.g. "1 / 16" becomes "1/16". Text without a
                    ' slash, or that fails conversion, is dropped so OrigValue is kept.
                    sTemp = Replace(sTemp, " ", "")
                    If InStr(sTemp, "/") = 0 Then
                        'Huh... no fraction bar. Not a valid faction value
                        bValue = False
                    Else
                        Try
                            If Not (IsNumeric(ConvertFractionToDecimal(sTemp))) Then bValue = False
                        Catch ex As Exception
                            bValue = False
                        End Try
                    End If
                    If bValue = False Then sTemp = Nothing
                Case "DimensionAnswerDisplay", "QuestionAnswerDisplay", "QuestionPrefix", "QuestionAnswerPrefix",
                     "QuestionSuffix", "QuestionAnswerSuffix"
                    'Note:  These values should not be "prettied", they should grab values straight from table
                    If Len(sTemp) = 0 Then
                        ' For these fields a blank table value returns Nothing, not OrigValue, so
                        ' the caller can tell "no override" from an inherited value.
                        sValue = Nothing
                    End If
                Case "DisplayFormat"
                    'Blank values should all be treated as NameAndAnswer.
                    If Len(sTemp) = 0 Or UCase(sTemp) = "DO NOT USE" Then
                        ' A blank or "DO NOT USE" value gives "Name and Answer". The DO NOT USE
                        ' check below then clears sTemp, so this default is what gets returned.
                        sValue = "Name and Answer"
                    End If
                Case "EndsLine"
                    ' EndsLine always becomes "True" or "False", never blank, so the table value
                    ' always replaces OrigValue for this field.
                    sTemp = sTemp.Trim.Equals("TRUE", StringComparison.OrdinalIgnoreCase).ToString
                Case Else
                    'Blank is OK, it is a valid answer
            End Select

            'There are some cases where different values map to the true or false value of a checkbox (e.g. Display Format)
            If UCase(sTemp) = "DO NOT USE" Then sTemp = Nothing

            ' A non-blank table value wins. Otherwise sValue keeps OrigValue or the per-field
            ' result set above.
            If Len(sTemp) > 0 Then sValue = sTemp
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' DescriptionClass is passed as Nothing, so the fixed settings "12", "13" and "14" are used,
    ''' keyed by the group's HeaderBackEndName.
    ''' </summary>
    Public Overridable Function Desc_OverrideValues(ByVal Field As String, ByVal OrigValue As String, ByVal DescGroup As clsDescriptionGroup,
                                                    ByVal SourceCommon As VSACommon,
                                                    Optional ByVal Source As Object = Nothing) As String

        ' Note that the new way of hoping on the description class is preserved if a class is avail.
        'This works for the new workflow mechanism but not until the find description work flow has run.
        'The newer methodology is prefered anyways since it does not hard code table settings into the PK.
        Return Desc_OverrideValues(Field, OrigValue, DescGroup.HeaderBackEndName, Nothing, SourceCommon, Source)

    End Function


End Class
