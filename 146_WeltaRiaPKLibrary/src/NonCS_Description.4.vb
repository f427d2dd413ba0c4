' Turns one description rule action into visibility changes or new segments of the partial
' description being built for the current window. ApplyShowOrHideAction first maps the action name
' to a show flag. It then derives a prefix and section name from the target type and checks the
' shared description object for that section. If the section already holds a segment for this
' unit, only its visibility changes; otherwise the matching question, dimension, grille, product
' or mull data is added through m_oDescriptionObject. The caller must set m_oCurrentWindow first,
' and the method also reads m_oDescriptionSource, m_oSourceCommon and the m_oPrevPrefixes stack.
Option Strict Off
Option Explicit On


Imports WeltaRia.ApplicationObjects

Imports WeltaRia.Core


Partial Public Class NonCS_Description
    Inherits WeltaRia.VSAPKLibrary

#Region "Members"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Handles one rule row. TargetType says where the item lives, QGName and QuestionName name it,
    ''' and ActionName chooses show, hide or an include command. RuleOrder becomes the order of a
    ''' section this call creates, and RuleID goes into the section name lookup.
    ''' </summary>
    Private Sub ApplyShowOrHideAction(ByVal TargetType As String, ByVal QGName As String, ByVal QuestionName As String, ByVal AnswerName As String, ByVal ActionName As String, ByVal ActionExtraInfo As String, ByVal RuleOrder As Integer, ByVal RuleID As Integer)

        Dim bShow As Boolean = True

        ' Any action name not listed here and not starting with INCLUDE or GRILLE, other than the
        ' mull value command, ends the method with nothing added or changed.
        Select Case ActionName
            Case PARTIAL_DESCRIPTION_SHOW_ITEM
                bShow = True
            Case PARTIAL_DESCRIPTION_HIDE_ITEM
                bShow = False
            Case PARTIAL_DESCRIPTION_SHOW_ITEM_IF_VISIBLE
                ' The new segment's visibility follows whatever IsItemVisible reports for the
                ' target, so an item hidden on the window is added as a hidden segment.
                bShow = IsItemVisible(TargetType, QGName, QuestionName)
            Case Else
                ' Include and grille commands have no hide form, so they always produce visible
                ' content.
                If (ActionName.StartsWith("INCLUDE") _
                    OrElse ActionName.StartsWith("GRILLE")) _
                    Or ActionName.Equals(TABLE_SECTION_COMMAND_MULL_VALUE_DISPLAY) Then
                    bShow = True
                Else
                    Exit Sub
                End If
        End Select

        ' All lookups below start from the window the caller placed in m_oCurrentWindow; its
        ' parent windowset serves the layout, windowset, group, product and mull-info targets.
        Dim win As AWindow = m_oCurrentWindow
        Dim ws As AWindowset = win.ParentWindowset
        Dim oWinProps As WindowInfo_DT = Nothing
        ' The window's unit number keys the segments added below; without window properties it
        ' stays 0.
        oWinProps = GetWinProps(win)

        Dim lOrder As Integer = 0
        Dim iUnitNum As Integer = 0
        If Not oWinProps Is Nothing Then iUnitNum = oWinProps.UnitNumber

        Dim sUnitPrefix As String = Nothing

        ' With the visual indicator flag on, the window's indicator is passed as the unit prefix;
        ' otherwise Nothing is passed to every Add call.
        If m_bUseVisualIndicatorForPrefix Then
            sUnitPrefix = win.VisualIndicator
        End If
        Dim sPrefix As String = GetSectionPrefixByTargetType(TargetType, QGName, QuestionName, ActionName, ActionExtraInfo)

        ' The section is looked up by name before anything is added, so a first occurrence can be
        ' told apart from a repeat for another window.
        Dim sSectionName As String = GetSectionNameByTargetType(TargetType, QGName, QuestionName, ActionName, ActionExtraInfo, RuleID)
        Dim bIsNewSection As Boolean = False
        Dim bIsNewUnit As Boolean = False
        Dim oSection As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)

        ' A new section takes the rule's order, while an existing one keeps its stored order so a
        ' later rule does not move it.
        If oSection Is Nothing Then
            lOrder = RuleOrder
            bIsNewSection = True
        Else
            bIsNewUnit = True
            lOrder = oSection.Order
            Dim iOtherUnitNum As Integer = 1
            ' Windowset-level targets are matched on the window's unit number, as are all other
            ' targets except grille pattern questions, which use their first glass unit number.
            ' Compare against the same key the segments were added with,
            ' or every call will look like a new unit.
            Select Case TargetType
                Case TARGET_TYPE_GRILLE_PATTERN_QUESTION
                    ' Grille pattern glass segments start at 10*(unit-1)+1, the same numbering
                    ' used when they are added further down; for unit 2 that is 11.
                    iOtherUnitNum = 10 * (iUnitNum - 1) + 1
                Case Else
                    iOtherUnitNum = iUnitNum
            End Select
            ' A segment already carrying this unit index means this window has been added to the
            ' section before.
            For Each oSeg As DescriptionSegment In oSection.Segments
                If oSeg.UnitIndex = iOtherUnitNum Then
                    bIsNewUnit = False
                    Exit For
                End If
            Next
        End If

        ' When the section exists and already has this unit, only the section's visibility is
        ' switched and nothing is added, so repeated rules do not duplicate segments. Example: a
        ' hide rule on a section holding unit 1, for window unit 1, sets Visible to False and
        ' returns.
        If Not (bIsNewSection Or bIsNewUnit) Then
            oSection.Visible = bShow
            Exit Sub
        End If

        ' Each case resolves its object from the window, windowset, group, wrapping or grille. If
        ' any link on the way is Nothing, the method returns at once, skipping the section order
        ' step at the end.
        Select Case TargetType

            Case TARGET_TYPE_WINDOW_QUESTION
                Dim qg As QuestionGroup = win.QuestionGroups(QGName)
                If qg Is Nothing Then Exit Sub
                Dim q As Question = qg.Questions(QuestionName)
                If q Is Nothing Then Exit Sub

                ' Window questions use the AddQuestion form that takes the question group and the
                ' shared previous-prefix stack instead of the computed section prefix.
                Dim prevWinPrefixes As Stack(Of KeyValuePair(Of AWindow, String)) = m_oPrevPrefixes
                m_oDescriptionObject.AddQuestion(qg, win, SegmentKeyType.Window, iUnitNum, _
                                        sUnitPrefix, prevWinPrefixes, q, _
                                        lOrder, bShow)

            Case TARGET_TYPE_WINDOW_DIMENSION
                Dim dim1 As Dimension = win.Dimensions(QuestionName)
                If dim1 Is Nothing Then Exit Sub

                ' Window dimensions pass both the computed prefix and the previous-prefix stack;
                ' the windowset and group dimension cases pass Nothing for the stack.
                Dim prevWinPrefixes As Stack(Of KeyValuePair(Of AWindow, String)) = m_oPrevPrefixes
                m_oDescriptionObject.AddDimension(sPrefix, win, SegmentKeyType.Window, iUnitNum, _
                                                  sUnitPrefix, dim1, prevWinPrefixes, _
                                                  lOrder, bShow)

            Case TARGET_TYPE_LAYOUT_QUESTION
                Dim q As Question = ws.LayoutQuestions(QuestionName)
                If q Is Nothing Then Exit Sub
                ' Layout questions belong to the windowset but are still keyed with this window's
                ' unit number.
                m_oDescriptionObject.AddQuestion(sPrefix, ws, SegmentKeyType.Windowset, iUnitNum, _
                                                 sUnitPrefix, q, _
                                                 lOrder, bShow)

            Case TARGET_TYPE_WINDOWSET_DIMENSION
                Dim dim1 As Dimension = ws.FindDimension(QuestionName)
                If dim1 Is Nothing Then Exit Sub
                m_oDescriptionObject.AddDimension(sPrefix, ws, SegmentKeyType.Windowset, iUnitNum, _
                                                 sUnitPrefix, dim1, Nothing, _
                                                 lOrder, bShow)

            Case TARGET_TYPE_WINDOWGROUP_DIMENSION
                ' Group dimensions are searched on the windowset's parent group, not on the
                ' window.
                Dim wg As AWindowGroup = ws.ParentWindowGroup
                If wg Is Nothing Then Exit Sub
                Dim dim1 As Dimension = wg.FindDimension(QuestionName)
                If dim1 Is Nothing Then Exit Sub
                m_oDescriptionObject.AddDimension(sPrefix, wg, SegmentKeyType.Windowgroup, iUnitNum, _
                                                 sUnitPrefix, dim1, Nothing, _
                                                 lOrder, bShow)

            Case TARGET_TYPE_WRAPPING_QUESTION
                ' Wrapping questions are found through the window's parent wrapping and keyed as
                ' wrapping segments.
                Dim wrap As MIREVELWrapping = win.ParentWrapping
                If wrap Is Nothing Then Exit Sub
                Dim qg As QuestionGroup = wrap.QuestionGroups(QGName)
                If qg Is Nothing Then Exit Sub
                Dim q As Question = qg.Questions(QuestionName)
                If q Is Nothing Then Exit Sub
                m_oDescriptionObject.AddQuestion(sPrefix, wrap, SegmentKeyType.Wrapping, iUnitNum, _
                                                 sUnitPrefix, q, _
                                                 lOrder, bShow)

            Case TARGET_TYPE_GRILLE_APP_QUESTION
                Dim ga As AGrilleApp = win.Grilleapp
                If ga Is Nothing Then Exit Sub
                Dim q As Question = ga.Questions(QuestionName)
                If q Is Nothing Then Exit Sub
                m_oDescriptionObject.AddQuestion(sPrefix, ga, SegmentKeyType.Glass, iUnitNum, _
                                                 sUnitPrefix, q, _
                                                 lOrder, bShow)

            ' Adds the grille app's display name as one glass item, using it as both key and
            ' value. The visible argument is True here rather than bShow, and a missing display
            ' name adds nothing.
            Case "GrilleApp"
                Dim ga As AGrilleApp = win.Grilleapp
                If ga Is Nothing OrElse ga.DisplayName Is Nothing Then Exit Sub
                Dim sDisplay As String = ga.DisplayName
                m_oDescriptionObject.AddItem(sSectionName, sSectionName, lOrder, ga, SegmentKeyType.Glass, _
                                            iUnitNum, sUnitPrefix, "GrilleApp", _
                                            sDisplay, ITEM_DISPLAY_GRILLE_APP, sDisplay, True, _
                                            ItemDisplayType.KeyAndValue, Nothing, ItemType.Grille)

            ' Same as the grille app case, but for the window's grille pattern.
            Case "GrillePattern"
                Dim gp As AGrillePattern = win.Grillepattern
                If gp Is Nothing OrElse gp.DisplayName Is Nothing Then Exit Sub
                Dim sDisplay As String = gp.DisplayName
                m_oDescriptionObject.AddItem(sSectionName, sSectionName, lOrder, gp, SegmentKeyType.Glass, _
                                            iUnitNum, sUnitPrefix, "GrillePattern", _
                                            sDisplay, ITEM_DISPLAY_GRILLE_PATTERN, sDisplay, True, _
                                            ItemDisplayType.KeyAndValue, Nothing, ItemType.Grille)

            Case TARGET_TYPE_GRILLE_PATTERN_QUESTION
                Dim gp As AGrillePattern = win.Grillepattern
                If gp Is Nothing Then Exit Sub
                ' Each glass gets its own unit index, starting at 10*(unit-1)+1. For window unit 3
                ' the glasses become 21, 22, 23, which keeps the glasses of different windows
                ' apart.
                iUnitNum = 10 * (iUnitNum - 1) + 1
                For Each g As Glass In win.glass
                    Dim q As Question = g.Questions(QuestionName)
                    ' A glass without this question is skipped before the increment, so it does
                    ' not use up an index.
                    If q Is Nothing Then Continue For
                    m_oDescriptionObject.AddQuestion(sPrefix, g, SegmentKeyType.Glass, iUnitNum, _
                                                     sUnitPrefix, q, lOrder, bShow)
                    iUnitNum += 1
                Next


            ' Chooses the item key, display prefix, value and item type from the include command.
            ' A single windowset item is then added unless the type is grille.
            Case TARGET_TYPE_PRODUCT_INFO
                Dim sKeyPrefix As String = ""
                Dim sValuePrefix As String = ""
                Dim sItemKey As String = QuestionName
                Dim sItemValue As String = ""
                Dim eItemType As ItemType

                Select Case ActionName
                    Case TABLE_SECTION_COMMAND_INCLUDE_SERIES
                        sKeyPrefix = "Series"
                        sValuePrefix = "Series"
                        eItemType = ItemType.Product
                        sItemValue = win.SeriesDisplayName
                    Case TABLE_SECTION_COMMAND_INCLUDE_PRODUCT_TYPE
                        sKeyPrefix = ITEM_KEY_PRODUCT_TYPE
                        sValuePrefix = ITEM_DISPLAY_PRODUCT_TYPE
                        eItemType = ItemType.Product
                        sItemValue = win.ProductTypeDisplayName
                    Case TABLE_SECTION_COMMAND_INCLUDE_BASE_PRODUCT_TYPE
                        sKeyPrefix = ITEM_KEY_BASE_TYPE
                        sValuePrefix = ITEM_DISPLAY_BASE_TYPE
                        eItemType = ItemType.Product
                        sItemValue = win.BaseProductTypeDisplayName
                    Case TABLE_SECTION_COMMAND_INCLUDE_SHAPE
                        sKeyPrefix = "Shape"
                        sValuePrefix = "Shape"
                        eItemType = ItemType.Product
                        sItemValue = win.ShapeDisplayName
                    Case TABLE_SECTION_COMMAND_INCLUDE_PRODUCT_CONFIG
                        sKeyPrefix = ITEM_KEY_PRODUCT_CONFIG
                        sValuePrefix = ITEM_DISPLAY_PRODUCT_CONFIG
                        eItemType = ItemType.Product
                        sItemValue = win.ProductConfigurationDisplayName
                    Case TABLE_SECTION_COMMAND_INCLUDE_OPERATION
                        sKeyPrefix = "Operation"
                        sValuePrefix = "Operation"
                        eItemType = ItemType.Product
                        Dim windows As New WindowList
                        ' With full windowsets every window of the set counts; otherwise only the
                        ' windows of this windowset that the description source holds are passed
                        ' to GetOperationConfiguration.
                        If m_oDescriptionSource.ContainsFullWindowsets Then
                            windows.AddRange(ws.Windows)
                        Else
                            For Each win1 As AWindow In ws.Windows
                                If m_oDescriptionSource.Windows.Contains(win1) Then
                                    windows.Add(win1)
                                End If
                            Next
                        End If
                        sItemValue = GetOperationConfiguration(windows, True)
                    Case TABLE_SECTION_COMMAND_INCLUDE_OA_SIZE
                        sKeyPrefix = ITEM_KEY_OVERALL_SIZE
                        sValuePrefix = ITEM_KEY_OVERALL_SIZE
                        eItemType = ItemType.Product
                        sItemValue = win.ShapeDisplayName
                        Dim sOverallSize As String = String.Empty
                        ' With full windowsets the overall size comes from the windowset's own
                        ' properties; otherwise it is computed from the source's windows in this
                        ' windowset.
                        If m_oDescriptionSource.ContainsFullWindowsets Then
                            sOverallSize = GetOverallSizeByWindowsetProperties(ws)
                        Else
                            Dim windows As New WindowList
                            For Each win1 As AWindow In ws.Windows
                                If m_oDescriptionSource.Windows.Contains(win1) Then
                                    windows.Add(win1)
                                End If
                            Next
                            sOverallSize = GetOverallSizeByWindowList(windows)
                        End If
                        sItemValue = sOverallSize
                    Case TABLE_SECTION_COMMAND_INCLUDE_FACING
                        sKeyPrefix = "Facing"
                        sValuePrefix = "Facing"
                        eItemType = ItemType.Product
                        ' Only left and right facing get a translated text from DataAccess; any
                        ' other facing value keeps "None".
                        Dim iFacing As FacingTypes = ws.Facing
                        Dim sFacing As String = "None"
                        If iFacing = FacingTypes.Left Then
                            sFacing = DataAccess.GetStandardPKMessageTranslation(149, iFacing.ToString)
                        ElseIf iFacing = FacingTypes.Right Then
                            sFacing = DataAccess.GetStandardPKMessageTranslation(150, iFacing.ToString)
                        End If
                        sItemValue = sFacing
                    Case TABLE_SECTION_COMMAND_MULL_VALUE_DISPLAY
                        sKeyPrefix = "MullValue"
                        sValuePrefix = ITEM_DISPLAY_MULL_VALUE
                        eItemType = ItemType.Mull
                        ' The mull value comes from the first mull of the description source, not
                        ' from this window.
                        Dim mull As Mull = m_oDescriptionSource.Mulls(0)
                        Dim fMullValue As Single = mull.Value
                        sItemValue = fMullValue.ToString
                    Case PARTIAL_DESCRIPTION_SHOW_ITEM
                        ' For the show-item action, QuestionName picks which special section is
                        ' built.
                        Select Case QuestionName
                            Case PARTIAL_DESC_GRILLES_GRILLE_LAYOUT_SECTION_NAME
                                sKeyPrefix = "GrilleLayout"
                                sValuePrefix = "GrilleLayout"
                                eItemType = ItemType.Grille
                                Dim iGlassCount As Integer = win.glass.Count
                                Dim iUnitIndex As Integer = 0
                                ' Grille layouts are added per glass directly. A single glass uses
                                ' unit index 0, while with several glasses they are numbered 1, 2,
                                ' 3 and so on. Example: a window with two glasses adds indexes 1
                                ' and 2.
                                For igl As Integer = 0 To iGlassCount - 1
                                    Dim oGlass As Glass = win.glass(igl)
                                    iUnitIndex = igl
                                    If iGlassCount > 1 Then iUnitIndex += 1

                                    sItemValue = BuildGlassLayoutString(oGlass)
                                    ' Each glass item is keyed to the glass itself, and its layout
                                    ' text is used as both key and value.
                                    m_oDescriptionObject.AddItem(sSectionName, sSectionName, lOrder, _
                                                                 oGlass, SegmentKeyType.Glass, iUnitIndex, sUnitPrefix, _
                                                                 sKeyPrefix, sItemValue, sValuePrefix, _
                                                                 sItemValue, True, ItemDisplayType.KeyAndValue, _
                                                                 Nothing, ItemType.Grille)
                                Next
                            Case PARTIAL_DESC_WINDOWSET_NAME_SECTION_NAME
                                sKeyPrefix = ITEM_KEY_WINDOWSET_NAME
                                sValuePrefix = ITEM_KEY_WINDOWSET_NAME
                                eItemType = ItemType.Product
                                sItemValue = ws.Name
                            Case PARTIAL_DESC_ROOM_LOCATION_SECTION_NAME
                                sKeyPrefix = ITEM_KEY_ROOM_LOCATION
                                sValuePrefix = ITEM_KEY_ROOM_LOCATION
                                eItemType = ItemType.Product
                                ' Room location and the special order fields come from the shared
                                ' common source, not from the window.
                                sItemValue = m_oSourceCommon.CommentRoomField
                            Case PARTIAL_DESC_SPECIAL_ORDER_SECTION_NAME
                                sKeyPrefix = ITEM_KEY_SPECIAL_ORDER
                                sValuePrefix = ITEM_KEY_SPECIAL_ORDER
                                eItemType = ItemType.Product
                                sItemValue = m_oSourceCommon.CustomProcess.ToString
                            Case PARTIAL_DESC_SPECIAL_ORDER_COMMENT_SECTION_NAME
                                sKeyPrefix = ITEM_KEY_SPECIAL_ORDER_COMMENT
                                sValuePrefix = ITEM_KEY_SPECIAL_ORDER_COMMENT
                                eItemType = ItemType.Product
                                sItemValue = m_oSourceCommon.CustomProcessComment
                        End Select

                End Select
                ' Since grilles are a special case we do not want to add anything as a global item if it is a
                ' grille layout rule action.  Instead, we want just the groups and actual grilles added to
                ' the description segments.
                If eItemType <> ItemType.Grille Then
                    m_oDescriptionObject.AddItem(sSectionName, sSectionName, lOrder, ws, SegmentKeyType.Windowset, _
                                            iUnitNum, sUnitPrefix, sKeyPrefix, _
                                            sItemValue, sValuePrefix, sItemValue, True, ItemDisplayType.KeyAndValue, _
                                            Nothing, eItemType)
                End If
                ' Decide if we need to add "x" or "/" delimiters.
                Select Case ActionName
                    Case TABLE_SECTION_COMMAND_INCLUDE_OA_SIZE
                        ' The replacement is registered only if the section now exists under this
                        ' name; the overall size values are joined with "x".
                        Dim segSect As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
                        If segSect IsNot Nothing Then
                            segSect.AddTokenReplacement(OVERALL_SIZE_DELIMITER_TOKEN, "x")
                        End If
                    Case TABLE_SECTION_COMMAND_INCLUDE_OPERATION
                        ' Operation values get "/" as their delimiter in the same way.
                        Dim segSect As DescriptionSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
                        If segSect IsNot Nothing Then
                            segSect.AddTokenReplacement(OPERATION_DELIMITER_TOKEN, "/")
                        End If
                End Select
            Case TARGET_TYPE_EXTENSIBLE_MULL_QUESTION
                ' Gathers mulls from all four sides of the window. The Contains check keeps a mull
                ' found in more than one side list from being processed twice.
                Dim oMulls As New MullList
                For Each m As Mull In win.TopMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.BottomMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.LeftMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.RightMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next

                For Each oMull As Mull In oMulls

                    Dim q As ExtensibleMullQuestion = oMull.Questions(QuestionName)
                    ' Mulls that do not carry this question are skipped.
                    If q Is Nothing Then Continue For
                    Dim sItemKey As String = String.Empty
                    Dim sItemValue As String = String.Empty
                    ' Key and value depend on the question type. Combo and autocomplete questions
                    ' use the current answer's backend and display names, while numeric and string
                    ' questions use their value for both. Any other type leaves both empty but
                    ' still adds the item.
                    Select Case q.QuestionType
                        Case QuestionTypes.Autocomplete, QuestionTypes.StringCombo
                            Dim subAnswer As ExtensibleMullAnswer = q.CurrentAnswer
                            ' With no current answer, the key and value stay empty strings.
                            If subAnswer IsNot Nothing Then
                                sItemKey = subAnswer.BackendName
                                sItemValue = subAnswer.DisplayName
                            Else

                            End If
                        Case QuestionTypes.NumericUpDown
                            Dim fMullVal As Single = q.CurrentFloatValue
                            sItemKey = fMullVal.ToString
                            sItemValue = sItemKey
                        Case QuestionTypes.StringType
                            sItemKey = q.CurrentStringValue
                            sItemValue = sItemKey
                    End Select

                    ' Extensible mull items go into the fixed mull section keyed to each mull,
                    ' with the question's names as key and display prefix. Unlike most other
                    ' cases, they take bShow as their visibility.
                    m_oDescriptionObject.AddItem(MULL_SECTION_NAME, MULL_SECTION_NAME, Nothing, oMull, SegmentKeyType.Mull, _
                                                 iUnitNum, sUnitPrefix, q.BackendName, sItemKey, q.DisplayName, sItemValue, bShow, _
                                                 ItemDisplayType.KeyAndValue, Nothing, ItemType.Mull)
                Next

            Case "MullValue"
                Dim oMulls As New MullList
                For Each m As Mull In win.TopMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.BottomMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.LeftMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.RightMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next

                ' Each mull bounding the window adds its value as a separate windowset item, all
                ' sharing this window's unit number.
                For Each oMull As Mull In oMulls
                    Dim fValue As Single = oMull.Value
                    Dim sValue As String = fValue.ToString
                    m_oDescriptionObject.AddItem(sSectionName, sSectionName, lOrder, ws, SegmentKeyType.Windowset, iUnitNum, sUnitPrefix, _
                                                "MullValue", sValue, ITEM_DISPLAY_MULL_VALUE, _
                                                sValue, True, ItemDisplayType.KeyAndValue, Nothing, ItemType.Mull)

                Next

            Case TARGET_TYPE_MULL_INFO
                Dim sKeyPrefix As String = ""
                Dim sValuePrefix As String = ""
                Dim eType As ItemType = ItemType.Mull
                Dim sValue As String = ""
                ' The key and display prefix are set once per action. An action name outside these
                ' four leaves them empty.
                Select Case ActionName
                    Case TABLE_SECTION_COMMAND_INCLUDE_MULL_OPTION
                        sKeyPrefix = ITEM_KEY_MULL_OPTION
                        sValuePrefix = ITEM_KEY_MULL_OPTION
                    Case TABLE_SECTION_COMMAND_INCLUDE_MULL_ORIENTATION
                        sKeyPrefix = ITEM_KEY_MULL_ORIENTATION
                        sValuePrefix = ITEM_KEY_MULL_ORIENTATION
                    Case TABLE_SECTION_COMMAND_INCLUDE_MULL_SIZE
                        sKeyPrefix = ITEM_KEY_MULL_SIZE
                        sValuePrefix = ITEM_KEY_MULL_SIZE
                    Case TABLE_SECTION_COMMAND_INCLUDE_MULL_TYPE
                        sKeyPrefix = ITEM_KEY_MULL_TYPE
                        sValuePrefix = ITEM_KEY_MULL_TYPE
                End Select

                Dim oMulls As New MullList
                For Each m As Mull In win.TopMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.BottomMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.LeftMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next
                For Each m As Mull In win.RightMulls
                    If Not oMulls.Contains(m) Then oMulls.Add(m)
                Next

                For Each oMull As Mull In oMulls

                    ' The value is read again for each mull with the same action, and one
                    ' windowset item is added per mull.
                    Select Case ActionName
                        Case TABLE_SECTION_COMMAND_INCLUDE_MULL_OPTION
                            sValue = oMull.SelectedMullOptionBackendName
                        Case TABLE_SECTION_COMMAND_INCLUDE_MULL_ORIENTATION
                            sValue = oMull.MullOrientation.ToString
                        Case TABLE_SECTION_COMMAND_INCLUDE_MULL_SIZE
                            ' A vertical mull reports its height as its size and any other
                            ' orientation reports its width. Example: a vertical mull with height
                            ' 48 gives "48".
                            If oMull.MullOrientation = MullOrientations.Vertical Then
                                Dim fHeight As Single = oMull.Height
                                sValue = fHeight.ToString
                            Else
                                Dim fWidth As Single = oMull.Width
                                sValue = fWidth.ToString
                            End If
                        Case TABLE_SECTION_COMMAND_INCLUDE_MULL_TYPE
                            sValue = oMull.MullType.ToString
                    End Select

                    m_oDescriptionObject.AddItem(sSectionName, sSectionName, lOrder, ws, SegmentKeyType.Windowset, iUnitNum, sUnitPrefix, _
                                             sKeyPrefix, sValue, sValuePrefix, sValue, True, _
                                             ItemDisplayType.KeyAndValue, Nothing, eType)
                Next

        End Select

        ' The Add calls create the section. Reading it again by name sets its order to the rule's
        ' order. If nothing was added under this name, for example when no mull carries the
        ' question, the lookup gives Nothing and no order is set.
        If bIsNewSection Then
            oSection = m_oDescriptionObject.Sections.GetSectionByName(sSectionName)
            If Not oSection Is Nothing Then
                oSection.Order = lOrder
            End If
        End If
    End Sub

#End Region


End Class
