Option Strict On
Option Explicit On

Imports WeltaRia.VSAPKLibrary
Imports ZALDETIA.CommonLibrary
Imports System.Text
'----------------------------------------------------------
' SERIES SPECIFIC PARTIAL DESCRIPTIONS
'----------------------------------------------------------
Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region " Constants "

    '----------------------------------------------------------
    ' Description Sections
    '----------------------------------------------------------

    '----------------------------------------------------------
    ' Partial Description Section Names
    '----------------------------------------------------------

    '----------------------------------------------------------
    ' Description Item Keys
    '----------------------------------------------------------

    '----------------------------------------------------------
    ' Description Item Display Names
    '----------------------------------------------------------

    '----------------------------------------------------------
    ' Unit Type Description Constants
    '----------------------------------------------------------
    ' Answer to exclude by default. Since this answer only contains position descriptions, 
    ' it shouldn't show up by itself when generating full descriptions. It should however, 
    ' be able to appear in partial "Unit Description" like sections.

#End Region

#Region " User-Defined Description Data Gathering "

    ''' <summary>
    ''' Adds product level user-defined data to the incoming descriptions.
    ''' </summary>
    ''' <param name="descriptions">Descriptions to update.</param>
    ''' <param name="SourceWindowset">Source Windowset.</param>
    ''' <param name="WindowsetIndex">Index of parent Windowgroup.</param>
    ''' <param name="Source">Source DescriptionSource to be used in retrieving the Questions
    ''' and Dimensions for the Windows at the current.</param>
    ''' <remarks></remarks>
    Private Sub AddProductData( _
        ByVal descriptions As IEnumerable(Of Description), _
        ByVal SourceWindowset As AWindowset, _
        ByVal WindowsetIndex As Integer, _
        ByVal Source As DescriptionSource)

        ' Determine which Window has the lowest level in the object hierchy.
        '   NOTE - This method assumes that the Windows in the incoming WindowList
        '          are ordered from the highest level to lowest level in the object
        '          hierarchy
        Dim LowestWindow As AWindow = Nothing

        ' Get the Window to be used for the unit type data. Since the lowest window
        '   could now be a position window, we want to define the Window to be used
        '   for unit type by type of product configuration
        Dim UnitTypeWindow As AWindow

        ' Since there may be more than one window, we are going to put the incoming windows
        '   into a temporary (and probably unnecessary) collection
        Dim Windows As New WindowList

        ' Facing information from the incoming windowset
        Dim WindowsetFacing As FacingTypes

        ' The shape of the current product
        Dim CurWinShape As WindowTypes

        ' Get the list of windows to use for product level user-defined items
        If Source.ContainsFullWindowsets Then
            ' The source contains a non-unit-level window. If this source is recognized
            '   as containing the full windowset, then we simply get all windows

            ' Get the lowest level window. The Window in the windowlist with the lowest
            '   level in the object hierarchy
            LowestWindow = SourceWindowset.Windows(0)

            ' The source contains the entire windowset, so we use them all.
            Windows.AddRange(SourceWindowset.Windows)
        Else
            ' Otherwise, the source is only a subsection of the entire set of windows.

            ' Cycle through all of the windows in the current windowset, adding valid Windows
            '   to our new collection
            For Each CurWindow As AWindow In SourceWindowset.Windows

                ' Only add the current window if it is in the list of windows to use
                If Source.Windows.Contains(CurWindow) Then
                    ' Determine if the current window is the lowest level window
                    If LowestWindow Is Nothing Then

                        ' This is the first window in the list of windows to use, therefore
                        '   it is the lowest level window. Also, since the incoming windows
                        '   is ordered from the highest level to lowest level in the object
                        '   hierarchy, we add all remaining windows to our new list without
                        '   checking if they are the lowest level.
                        LowestWindow = CurWindow
                    End If

                    ' Insert the valid window into the new collection
                    Windows.Add(CurWindow)
                End If
            Next
        End If

        ' LowestWindow is used below without a null check. The windowset must therefore have at
        ' least one window. For a partial source, at least one of its windows must also be in
        ' Source.Windows. UnitTypeWindow is that same first matching window.
        UnitTypeWindow = LowestWindow


        ' will load Series from Product DisplayName instead of QuestionGroup
        Dim SeriesDisplayName As String = DataAccess.TranslateMessage( _
                   LowestWindow.SeriesDisplayName, _
                   String.Format("{0:d}_{1}", TemplateTypes.Series, LowestWindow.SeriesID), _
                   TranslationTables.STTRN, _
                   "DisplayName")

        ' The enum name is the item value; the translated name is used only as display text.
        Dim ProductType As String = LowestWindow.ProductType.ToString()

        ' Translation keys have the form "<template type as integer>_<id>", because "{0:d}"
        ' formats the enum as its number. For example, a TemplateTypes value of 2 and an ID of 15
        ' give "2_15". Unlike the series name, this and the later display names pass through
        ' BreakSentenceCaseString first.
        Dim ProductTypeDisplayName As String = DataAccess.TranslateMessage( _
            BreakSentenceCaseString(LowestWindow.ProductTypeDisplayName), _
            String.Format("{0:d}_{1}", TemplateTypes.ProductType, LowestWindow.ProductTypeID), _
            TranslationTables.STTRN, _
            "DisplayName")

        Dim BaseProductType As String = LowestWindow.BaseProductType.ToString()

        Dim BaseProductTypeDisplayName As String = DataAccess.TranslateMessage( _
            BreakSentenceCaseString(LowestWindow.BaseProductTypeDisplayName), _
            String.Format("{0:d}_{1}", TemplateTypes.BaseType, LowestWindow.BaseProductTypeID), _
            TranslationTables.STTRN, _
            "DisplayName")

        ' The Shape item's value is the windowset's Shape enum name. Its displayed text, however,
        ' is translated from the lowest window's shape display name and ShapeID, so the two come
        ' from different objects.
        CurWinShape = SourceWindowset.Shape


        Dim ShapeDisplayName As String = SourceWindowset.Shape.ToString()

        Dim ShapeDisplayTranalatedName As String = DataAccess.TranslateMessage( _
            BreakSentenceCaseString(LowestWindow.ShapeDisplayName), _
            String.Format("{0:d}_{1}", TemplateTypes.Shape, LowestWindow.ShapeID), _
            TranslationTables.STTRN, _
            "DisplayName")

        Dim ProductConfiguration As String = SourceWindowset.ProductConfiguration.ToString()

        Dim ProductConfigurationDisplayName As String = DataAccess.TranslateMessage( _
            BreakSentenceCaseString(LowestWindow.ProductConfigurationDisplayName), _
            String.Format("{0:d}_{1}", TemplateTypes.ProductConfiguration, LowestWindow.ProductConfigurationID), _
            TranslationTables.STTRN, _
            "DisplayName")

        Dim UnitTypeVisible As Boolean = False
        ' This starts as False because GetUnitTypeFromWindow only assigns Visible when a current
        ' answer exists. Without an answer, the unit type item stays hidden.
        Dim UnitTypeDisplayName As String = GetUnitTypeFromWindow(UnitTypeWindow, UnitTypeVisible)

        ' This True is always overwritten, because GetOperationConfiguration assigns Visible on
        ' every call.
        Dim OperationVisible As Boolean = True
        Dim OperationConfiguration As String = GetOperationConfiguration(Windows, OperationVisible)
        Dim OverallSize As String = String.Empty

        ' This follows the same split as the window selection above. A full windowset uses its own
        ' Width and Height. A partial source uses only the bounding box of the selected windows.
        If Source.ContainsFullWindowsets Then
            OverallSize = GetOverallSizeByWindowsetProperties(SourceWindowset)
        Else
            ' Generate the Overall Size string based on the Windows
            OverallSize = GetOverallSizeByWindowList(Windows)
        End If

        WindowsetFacing = SourceWindowset.Facing

        ' Facings other than Right and Left display the literal, untranslated "None".
        Dim FacingDisplay As String = "None"
        If WindowsetFacing = FacingTypes.Right Then
            FacingDisplay = DataAccess.GetStandardPKMessageTranslation(149, WindowsetFacing.ToString)
        ElseIf WindowsetFacing = FacingTypes.Left Then
            FacingDisplay = DataAccess.GetStandardPKMessageTranslation(150, WindowsetFacing.ToString)
        End If

        Dim WinsetIndex As Integer = WindowsetIndex
        ' Product items are windowset level, so no window index is passed.
        Dim WindowIndex As String = Nothing
        Dim ItemIndex As Integer

        ' Add items at the Windowset level
        For Each Description As Description In descriptions

            ' Full descriptions put every product item in the single "Product" section with fixed
            ' visibility. Series, Base Type and Overall Size are shown. Product Type, Facing and
            ' Product Configuration are hidden. Shape is hidden for Position shapes. Unit Type and
            ' Operation use the flags computed above.
            If Description.IsFullDescription Then

                ' Add the Series
                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    "Series", _
                    SeriesDisplayName, _
                    "Series", _
                    SeriesDisplayName, _
                    True, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    ITEM_KEY_PRODUCT_TYPE, _
                    ProductType, _
                    ITEM_DISPLAY_PRODUCT_TYPE, _
                    ProductTypeDisplayName, _
                    False, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    ITEM_KEY_BASE_TYPE, _
                    BaseProductType, _
                    ITEM_DISPLAY_BASE_TYPE, _
                    BaseProductTypeDisplayName, _
                    True, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                ' Add the shape
                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    "Shape", _
                    ShapeDisplayName, _
                    "Shape", _
                    ShapeDisplayTranalatedName, _
                    Not (CurWinShape = WindowTypes.Position), _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                ' Add the unit type
                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    ITEM_KEY_UNIT_TYPE, _
                    UnitTypeDisplayName, _
                    ITEM_DISPLAY_UNIT_TYPE, _
                    UnitTypeDisplayName, _
                    UnitTypeVisible, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                ' Add the operation
                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    "Operation", _
                    OperationConfiguration, _
                    "Operation", _
                    OperationConfiguration, _
                    OperationVisible, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                ' Add the overall size
                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, WindowIndex, _
                    ITEM_KEY_OVERALL_SIZE, _
                    OverallSize, _
                    ITEM_DISPLAY_OVERALL_SIZE, _
                    OverallSize, _
                    True, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                ' Add the facing
                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    "Facing", _
                    FacingDisplay, _
                    "Facing", _
                    FacingDisplay, _
                    False, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)

                ' Add Product Configuration Value
                Description.AddItem( _
                    PRODUCT_SECTION_NAME, _
                    PRODUCT_SECTION_NAME, _
                    Nothing, _
                    SourceWindowset, _
                    SegmentKeyType.Windowset, _
                    WinsetIndex, _
                    WindowIndex, _
                    ITEM_KEY_PRODUCT_CONFIG, _
                    ProductConfiguration, _
                    ITEM_DISPLAY_PRODUCT_CONFIG, _
                    ProductConfigurationDisplayName, _
                    False, _
                    ItemDisplayType.ValueOnly, _
                    Nothing, _
                    ItemType.Product)
            Else
                ' Only want to set the values for a partial description

                ' Add the Series
                ItemIndex = 0
                ' The check is made against the "Product" section and the item key, but the item
                ' is written into its own "Product - ..." section. ItemIndex is reset to 0 before
                ' each check and is then passed on to AddItem. In partial descriptions every item
                ' is added as visible, unlike the full description.
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    "Series", _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_SERIES_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_SERIES_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        "Series", _
                        SeriesDisplayName, _
                        "Series", _
                        SeriesDisplayName, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)
                End If

                ' Add the ProductType
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    ITEM_KEY_PRODUCT_TYPE, _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_PRODUCT_TYPE_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_PRODUCT_TYPE_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        ITEM_KEY_PRODUCT_TYPE, _
                        ProductType, _
                        ITEM_DISPLAY_PRODUCT_TYPE, _
                        ProductTypeDisplayName, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)
                End If


                ' Add the base type information
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    ITEM_KEY_BASE_TYPE, _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_BASE_TYPE_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_BASE_TYPE_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        ITEM_KEY_BASE_TYPE, _
                        BaseProductType, _
                        ITEM_DISPLAY_BASE_TYPE, _
                        BaseProductTypeDisplayName, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)
                End If

                ' Add the shape
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    "Shape", _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_SHAPE_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_SHAPE_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        "Shape", _
                        ShapeDisplayName, _
                        "Shape", _
                        ShapeDisplayTranalatedName, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)
                End If

                ' Add the unit type
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    ITEM_KEY_UNIT_TYPE, _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_UNIT_TYPE_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_UNIT_TYPE_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        ITEM_KEY_UNIT_TYPE, _
                        UnitTypeDisplayName, _
                        ITEM_DISPLAY_UNIT_TYPE, _
                        UnitTypeDisplayName, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)
                End If

                ' Add the operation
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    "Operation", _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        "Operation", _
                        OperationConfiguration, _
                        "Operation", _
                        OperationConfiguration, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)

                    ' Add the delimeter token replacement value
                    Dim ProductOperationSection As DescriptionSection = _
                        Description.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OPERATION_SECTION_NAME)

                    ' The lookup comes after AddItem, so a section added by that call can be
                    ' found. If no section is returned, the token replacement is skipped.
                    If Not ProductOperationSection Is Nothing Then
                        ProductOperationSection.AddTokenReplacement( _
                            OPERATION_DELIMITER_TOKEN, "/")
                    End If

                End If

                ' Add the overall size
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    ITEM_KEY_OVERALL_SIZE, _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_OVERALL_SIZE_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_OVERALL_SIZE_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        ITEM_KEY_OVERALL_SIZE, _
                        OverallSize, _
                        ITEM_DISPLAY_OVERALL_SIZE, _
                        OverallSize, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)

                    ' Add the delimeter token replacement value
                    Dim OverallSizeSection As DescriptionSection = _
                        Description.Sections.GetSectionByName(PARTIAL_DESC_PRODUCT_OVERALL_SIZE_SECTION_NAME)

                    If Not OverallSizeSection Is Nothing Then
                        OverallSizeSection.AddTokenReplacement( _
                            OVERALL_SIZE_DELIMITER_TOKEN, "x")
                    End If
                End If

                ' Add the facing
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    "Facing", _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_FACING_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_FACING_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        "Facing", _
                        FacingDisplay, _
                        "Facing", _
                        FacingDisplay, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)
                End If

                ' Add the product configuration
                ItemIndex = 0
                If Description.UsesItem( _
                    PRODUCT_SECTION_NAME, _
                    ITEM_KEY_PRODUCT_CONFIG, _
                    ItemIndex) Then

                    Description.AddItem( _
                        PARTIAL_DESC_PRODUCT_PRODUCT_CONFIG_SECTION_NAME, _
                        PARTIAL_DESC_PRODUCT_PRODUCT_CONFIG_SECTION_NAME, _
                        ItemIndex, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WinsetIndex, _
                        WindowIndex, _
                        ITEM_KEY_PRODUCT_CONFIG, _
                        ProductConfiguration, _
                        ITEM_DISPLAY_PRODUCT_CONFIG, _
                        ProductConfigurationDisplayName, _
                        True, _
                        ItemDisplayType.ValueOnly, _
                        Nothing, _
                        ItemType.Product)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Generates the unit type string from the Windows
    ''' </summary>
    ''' <param name="SourceWindow">The window to obtain the unit type from.</param>
    Private Function GetUnitTypeFromWindow(ByVal SourceWindow As AWindow, ByRef Visible As Boolean) As String
        Dim UnitTypeQG As QuestionGroup = Nothing
        Dim UnitTypeString As String = String.Empty

        ' "Unit Type" is used as the name of both the question group and the question. If the
        ' group, the question or the current answer is missing, the function returns an empty
        ' string and leaves Visible as the caller set it.
        UnitTypeQG = SourceWindow.QuestionGroups(ITEM_DISPLAY_UNIT_TYPE)

        If Not UnitTypeQG Is Nothing Then
            Dim UnitTypeQ As Question = UnitTypeQG.Questions(ITEM_DISPLAY_UNIT_TYPE)

            If Not UnitTypeQ Is Nothing Then
                Dim UnitTypeA As Answer = UnitTypeQ.CurrentAnswer

                If Not UnitTypeA Is Nothing Then
                    UnitTypeString = UnitTypeQ.CurrentAnswer.DisplayName

                    ' Visible needs two things. The question must be shown or set by common logic,
                    ' and the answer text must not contain "Complete". String.Contains is an
                    ' ordinal, case-sensitive substring test, so an answer such as "Incomplete" is
                    ' also hidden, while "complete" is not.
                    Visible = ((UnitTypeQ.Visible OrElse (UnitTypeQ.CommonLogicValue = CommonLogicValues.Set)) _
                            AndAlso (Not UnitTypeString.Contains(FULL_DESC_UNIT_TYPE_ANSWER_TO_EXCLUDE)))

                    ' If the window is a replacement part
                    Dim ReplPartLocQ As Question = UnitTypeQG.Questions("Replacement Part Location")
                    If Not ReplPartLocQ Is Nothing AndAlso (ReplPartLocQ.Visible OrElse ReplPartLocQ.CommonLogicValue = CommonLogicValues.Set) _
                    AndAlso Not ReplPartLocQ.CurrentAnswer Is Nothing Then
                        ' The location is appended after Visible is computed, so its text never
                        ' affects visibility. Example: unit type "Sash" with location "Top" gives
                        ' "Sash Top".
                        UnitTypeString &= " " & ReplPartLocQ.CurrentAnswer.DisplayName
                    End If

                End If
            End If
        End If

        GetUnitTypeFromWindow = UnitTypeString

    End Function

    ''' <summary>
    ''' Generates the operation configuration string from the Windows
    ''' </summary>
    ''' <param name="Windows">Windows to obtain the operation configuration from.</param>
    Private Function GetOperationConfiguration(ByVal Windows As WindowList, ByRef Visible As Boolean) As String

        Dim Operations As New StringBuilder
        Dim IsOperationVisible As Boolean = True

        For Each CurWindow As AWindow In Windows
            Dim OperationQ As Question = SharedLibrary.GetOperationQuestion(CurWindow)
            If OperationQ IsNot Nothing Then
                ' A window with no shown operation question, or no non-blank answer, hides the
                ' whole item. It does not stop the other windows' answers from being joined.
                ' Example: answers "X", none, "O" give "X[OP_DELIM]O" with Visible False. With no
                ' windows the result is an empty string and Visible stays True.
                If OperationQ.Visible OrElse OperationQ.CommonLogicValue = CommonLogicValues.Set Then
                    Dim oper As Answer = OperationQ.CurrentAnswer
                    If oper IsNot Nothing AndAlso oper.DisplayName.Trim <> String.Empty Then
                        ' The delimiter goes only between appended answers, so skipped windows
                        ' leave no empty slot and no leading token.
                        If Operations.Length > 0 Then
                            Operations.Append(OPERATION_DELIMITER_TOKEN)
                        End If
                        Operations.Append(oper.DisplayName)
                    Else
                        IsOperationVisible = False
                    End If
                Else
                    IsOperationVisible = False
                End If
            Else
                IsOperationVisible = False
            End If
        Next

        Visible = IsOperationVisible

        Return Operations.ToString

    End Function

    ''' <summary>
    ''' Generates the overall size string of the specified Windowset
    ''' </summary>
    ''' <param name="SourceWindowset">The windowset to find the overall size of.</param>
    Private Function GetOverallSizeByWindowsetProperties(ByVal SourceWindowset As AWindowset) As String
        Dim OverallSize As New StringBuilder

        ' Width comes first and height second, matching the order used by
        ' GetOverallSizeByWindowList.
        OverallSize.Append(SourceWindowset.Width.ToString())
        OverallSize.Append(OVERALL_SIZE_DELIMITER_TOKEN)
        OverallSize.Append(SourceWindowset.Height.ToString())

        GetOverallSizeByWindowsetProperties = OverallSize.ToString

    End Function

    ''' <summary>
    ''' Generates the overall size string of the specified Windows
    ''' </summary>
    ''' <param name="Windows">The windows to find the overall size of.</param>
    Private Function GetOverallSizeByWindowList(ByVal Windows As WindowList) As String

        Dim OASizeWidth As Single
        Dim OASizeHeight As Single

        Dim SBuilder As New StringBuilder

        ' Initialize the extremes with the worst case scenario
        Dim LeftExtremity As Single = Single.MaxValue
        ' Single.MinValue is the most negative Single, not the smallest positive one, so any real
        ' edge replaces it. With an empty list these sentinels would remain and the subtraction
        ' would give negative infinity. The only caller reaches this point with at least one
        ' window.
        Dim RightExtremity As Single = Single.MinValue
        Dim BottomExtremity As Single = Single.MaxValue
        Dim TopExtremity As Single = Single.MinValue

        ' Find the extremes of all of the windows in the unit based on each edge
        For Each CurWindow As AWindow In Windows

            ' Find the most left edge
            If CurWindow.StartX < LeftExtremity Then
                LeftExtremity = CurWindow.StartX
            End If

            ' Find the most right edge
            If CurWindow.EndX > RightExtremity Then
                RightExtremity = CurWindow.EndX
            End If

            ' Find the most bottom edge
            If CurWindow.StartY < BottomExtremity Then
                BottomExtremity = CurWindow.StartY
            End If

            ' Find the most top edge
            If CurWindow.EndY > TopExtremity Then
                TopExtremity = CurWindow.EndY
            End If
        Next

        ' Calculate the overall size
        OASizeWidth = RightExtremity - LeftExtremity
        ' Y runs from StartY at the bottom to EndY at the top. Example: windows spanning X 0–24
        ' and 24–60, and Y 0–36 and 0–40, give width 60 and height 40, so the result is
        ' "60[OASIZE_DELIM]40".
        OASizeHeight = TopExtremity - BottomExtremity

        ' Return the formatted "Overall Size" in WidthxHeight format
        SBuilder.Append(OASizeWidth.ToString)
        SBuilder.Append(OVERALL_SIZE_DELIMITER_TOKEN)
        ' Single.ToString uses the current culture, so the decimal separator can differ between
        ' machines, for example "36,5" instead of "36.5".
        SBuilder.Append(OASizeHeight.ToString)

        Return SBuilder.ToString
    End Function


    ''' <summary>
    ''' Adds windowgroup dimension data to the incoming descriptions.
    ''' </summary>
    ''' <param name="descriptions">Descriptions to update.</param>
    ''' <param name="source">Source DescriptionSource to be used in retrieving the Questions
    ''' and Dimensions for the Windows at the specified branch.</param>
    ''' <remarks></remarks>
    Private Sub AddWindowGroupDimensionData( _
        ByVal descriptions As IEnumerable(Of Description), _
        ByVal source As DescriptionSource)

        ' Only a Windowgroup source gets group dimensions; for any other source type nothing is
        ' added.
        If source.SourceType = DescriptionSourceType.Windowgroup AndAlso _
           descriptions.Count > 0 Then

            ' Get the windowgroup
            Dim Windowgroup As AWindowGroup = CType(source.Source, AWindowGroup)

            ' Cycle through each windowgroup level dimension, adding data
            ' to the incoming descriptions
            For Each Dim4Windowgroup As Dimension In Windowgroup.Dimensions
                For Each Description As Description In descriptions
                    ' Every group dimension is added at index 0 with a new empty prefix stack,
                    ' because the group level has no enclosing window units.
                    Description.AddDimension( _
                        WINDOWGROUP_DIMENSIONS_SECTION_NAME, _
                        Windowgroup, _
                        SegmentKeyType.Windowgroup, _
                        0, _
                        Nothing, _
                        Dim4Windowgroup, _
                        New Stack(Of KeyValuePair(Of AWindow, String)), _
                        Nothing, _
                        False)
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds windowset dimension data to the incoming descriptions.
    ''' </summary>
    ''' <param name="descriptions">Descriptions to update.</param>
    ''' <param name="SourceWindowset">Source Windowset.</param>
    ''' <param name="WindowsetIndex">Index of the parent Windowgroup.</param>
    ''' <remarks></remarks>
    Private Sub AddWindowsetDimensionData( _
        ByVal descriptions As IEnumerable(Of Description), _
        ByVal SourceWindowset As AWindowset, _
        ByVal WindowsetIndex As Integer)

        ' Get the applicable descriptions for this windowset
        Dim applicableDescriptions As DescriptionList = GetApplicableDescriptions(descriptions, SourceWindowset)

        ' Only the descriptions that GetApplicableDescriptions returns for this windowset receive
        ' its dimensions. Each one gets a new empty prefix stack, since no window prefixes apply
        ' at windowset level.
        If applicableDescriptions.Count > 0 Then

            ' Cycle through each windowset level dimension, adding data
            ' to the incoming descriptions
            For Each Dim4Windowset As Dimension In SourceWindowset.Dimensions
                For Each Description As Description In applicableDescriptions
                    Description.AddDimension( _
                        WINDOWSET_DIMENSIONS_SECTION_NAME, _
                        SourceWindowset, _
                        SegmentKeyType.Windowset, _
                        WindowsetIndex, _
                        Nothing, _
                        Dim4Windowset, _
                        New Stack(Of KeyValuePair(Of AWindow, String)), _
                        Nothing, _
                        False)
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds window dimension data to the incoming descriptions.
    ''' </summary>
    ''' <param name="descriptions">Descriptions to update.</param>
    ''' <param name="SourceWindow">Source Window.</param>
    ''' <param name="WindowIndex">Index of the source Window.</param>
    ''' <param name="PrevPrefixes">Collection of Windows/prefixes that represent the unit levels above SourceWindow.</param>
    ''' <remarks></remarks>
    Private Sub AddWindowDimensionData( _
        ByVal descriptions As IEnumerable(Of Description), _
        ByVal SourceWindow As AWindow, _
        ByVal WindowIndex As Integer, _
        ByVal PrevPrefixes As Stack(Of KeyValuePair(Of AWindow, String)))

        ' Get the applicable descriptions for this window
        Dim applicableDescriptions As DescriptionList = GetApplicableDescriptions(descriptions, SourceWindow)

        ' If there are applicable descriptions
        If applicableDescriptions.Count > 0 Then

            ' Walk through all of the dimenisons at this level, adding the data
            ' to the incoming descriptions
            For Each Dim4Window As Dimension In SourceWindow.Dimensions
                For Each Description As Description In applicableDescriptions
                    ' At this point the stack holds only the prefixes of enclosing units. This
                    ' window's own prefix is pushed after its dimensions are added, so it applies
                    ' only to its subunits.
                    Description.AddDimension( _
                        WINDOW_DIMENSIONS_SECTION_NAME, _
                        SourceWindow, _
                        SegmentKeyType.Window, _
                        WindowIndex, _
                        Nothing, _
                        Dim4Window, _
                        PrevPrefixes, _
                        Nothing, _
                        Nothing)
                Next
            Next

        End If

        ' Keeps track of the prefixes for subunits of the source window
        Dim pushedPrefix As Boolean = False

        ' If this window is the first subunit of a group unit or a group unit itself
        If SourceWindow.SubUnitType = SubUnitTypes.GroupUnit OrElse _
        (Not SourceWindow.ParentWindow Is Nothing AndAlso SourceWindow.ParentWindow.SubUnits.Count > 1) Then
            ' Then add the current window and it's index to the prefixes stack to pass along to the subunits.
            PrevPrefixes.Push(New KeyValuePair(Of AWindow, String)(SourceWindow, WindowIndex.ToString))
            ' Despite the comment above, the push happens for every subunit whose parent has more
            ' than one subunit, not only for the first. For a parent with three subunits, each
            ' child pushes its own 1-based index ("1", "2", "3") before recursing into its own
            ' subunits.
            pushedPrefix = True
        End If

        ' Loop through the subunits and generate the dimension data for each one
        For i As Integer = 0 To SourceWindow.SubUnits.Count - 1
            ' Subunit indexes are 1-based (i + 1). Recursion runs even when this window had no
            ' applicable descriptions, so matching subunits below an unmatched parent still get
            ' their dimensions.
            Dim SubUnit As AWindow = CType(SourceWindow.SubUnits.Item(i), AWindow)

            ' Data Dimension: Recursively add the dimension data for the current window's sub units
            AddWindowDimensionData(descriptions, SubUnit, i + 1, PrevPrefixes)
        Next

        ' Remove the window's prefix from the stack after the subunits have been completed
        If pushedPrefix Then
            ' This pops exactly the entry pushed above, so sibling windows and later branches see
            ' only the prefixes of their own ancestors. An early exit added between the push and
            ' this pop would leave a stale prefix on the shared stack.
            PrevPrefixes.Pop()
        End If

    End Sub

    ''' <summary>
    ''' Adds window question data to the incoming descriptions.
    ''' </summary>
    ''' <param name="descriptions">Descriptions to update.</param>
    ''' <param name="SourceWindow">Source Window.</param>
    ''' <param name="WindowIndex">Index of the source Window.</param>
    ''' <param name="PrevPrefixes">Collection of Windows/prefixes that represent the unit levels above SourceWindow.</param>
    ''' <remarks></remarks>
    Private Sub AddWindowQuestionData( _
        ByVal descriptions As IEnumerable(Of Description), _
        ByVal SourceWindow As AWindow, _
        ByVal WindowIndex As Integer, _
        ByVal PrevPrefixes As Stack(Of KeyValuePair(Of AWindow, String)))

        ' Get the applicable descriptions for this window
        Dim applicableDescriptions As DescriptionList = GetApplicableDescriptions(descriptions, SourceWindow)

        ' If there are applicable descriptions
        If applicableDescriptions.Count > 0 Then

            ' Walk through all of the groups and questions, adding the data to the
            ' incoming descriptions
            For Each QGroup As QuestionGroup In SourceWindow.QuestionGroups
                For Each Q As Question In QGroup.Questions
                    For Each Description As Description In applicableDescriptions
                        ' Every question in every group is passed, hidden ones included. The
                        ' visible flag uses the same rule as unit type and operation: the question
                        ' is shown, or it is set by common logic.
                        Description.AddQuestion( _
                            QGroup, _
                            SourceWindow, _
                            SegmentKeyType.Window, _
                            WindowIndex, _
                            Nothing, _
                            PrevPrefixes, _
                            Q, Nothing, (Q.Visible OrElse Q.CommonLogicValue = CommonLogicValues.Set))
                    Next
                Next
            Next

        End If

        ' Keeps track of the prefixes for subunits of the source window
        Dim pushedPrefix As Boolean = False

        ' If this window is the first subunit of a group unit or a group unit itself
        If SourceWindow.SubUnitType = SubUnitTypes.GroupUnit OrElse _
        (Not SourceWindow.ParentWindow Is Nothing AndAlso SourceWindow.ParentWindow.SubUnits.Count > 1) Then
            ' Then add the current window and it's index to the prefixes stack to pass along to the subunits.
            PrevPrefixes.Push(New KeyValuePair(Of AWindow, String)(SourceWindow, WindowIndex.ToString))
            pushedPrefix = True
        End If

        ' Loop through the subunits and generate descriptions for each one
        For i As Integer = 0 To SourceWindow.SubUnits.Count - 1
            ' This uses the same 1-based indexing, unconditional recursion and push condition as
            ' AddWindowDimensionData, so question and dimension data for a window carry the same
            ' prefixes.
            Dim SubUnit As AWindow = CType(SourceWindow.SubUnits.Item(i), AWindow)

            ' Recursively add the question data for the current window's sub units
            AddWindowQuestionData(descriptions, SubUnit, i + 1, PrevPrefixes)
        Next

        ' Remove the window's prefix from the stack after the subunits have been completed
        If pushedPrefix Then
            PrevPrefixes.Pop()
        End If

    End Sub

#End Region

End Class
