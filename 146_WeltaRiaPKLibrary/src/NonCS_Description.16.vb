' Builds product-description text from a session's window sets and windows.
' Desc_GetOverallProductData writes one sub-description per window set into the group it is given.
' Each holds series, product type, shape, unit type, operation answers and overall size, and the
' raw parts are also recorded as product header info on the description class.
' Desc_GetWindowDimensionData passes a dictionary through Desc_GetDimensionAnswerData once per
' window, so every window's dimension answers collect in one group, and then appends that group to
' the caller's list. Override lookups can replace text or turn segments off, and an override
' result of "!" suppresses the value it replaces.
Imports VB = Microsoft.VisualBasic
Imports VSA = WeltaRia.VSAPKLibrary

Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.[Interface]

'3.586 Description functions from Paradigm 3.525

Partial Public Class NonCS_Description
    Inherits VSA

#Region "Constants"
#End Region

    ''' <summary>
    ''' Sets up the group as the product section with duplicate removal off, then adds one
    ''' sub-description per window set, in the order SourceCommon.WindowSets gives them.
    ''' </summary>
    Public Function Desc_GetOverallProductData(ByVal SourceCommon As MIREVELCommon, ByVal DescriptionClass As NonCS_Description.clsDescription, ByVal DescGroup As NonCS_Description.clsDescriptionGroup) As NonCS_Description.clsDescriptionGroup

        DescGroup.HeaderBackEndName = PRODUCT_SECTION_NAME
        DescGroup.RemoveDuplicates = False
        DescGroup.LocationPrefix = "Row" 'Default

        ' A missing description class is replaced with a default instance, because every override
        ' call below reads it.
        If DescriptionClass Is Nothing Then DescriptionClass = New NonCS_Description.clsDescription

        ' Gives each window set's sub-description a 1-based ID and Unique_IDs.
        Dim counter As Integer = 1
        Dim UnitType As String
        For Each aWindowSet As WeltaRia.AWindowset In SourceCommon.WindowSets
            Dim SeriesName As String
            Dim ProdTypeName As String
            Dim ShapeName As String

            'Get number of windows in windowset and number of windows in session
            Dim TempWindows As WindowList = New WindowList
            ' Becomes False when any window of the set is not in SourceCommon.Windows. The overall
            ' size is then measured from the included windows only, not from the window set's own
            ' width and height.
            Dim windowsetMatchesSpec As Boolean = True
            For Each aWindow As AWindow In aWindowSet.Windows
                ' The lookups below read TempWindows(0), so they rely on at least one window of
                ' the set being in the session.
                If SourceCommon.Windows.Contains(aWindow) Then TempWindows.Add(aWindow) Else windowsetMatchesSpec = False
            Next

            'Start String Creation
            SeriesName = DataAccess.TranslateMessage(TempWindows(0).CurrentTemplates.SeriesBackendName, String.Format("{0:d}_{1}", TemplateTypes.Series, TempWindows(0).SeriesID), TranslationTables.HierarchyNodes, "DisplayName")

            ' The header receives the translated series name before any override changes it.
            DescriptionClass.AddProductHeaderInfo("Series", SeriesName)

            ' Each override has two forms. Additional descriptions pass the header back-end name
            ' and the description class, while others pass the group itself. Every override below
            ' follows this pattern.
            If DescriptionClass.IsAdditionalDescription Then
                SeriesName = Desc_OverrideValues("SeriesDisplay", SeriesName, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            Else
                SeriesName = Desc_OverrideValues("SeriesDisplay", SeriesName, DescGroup, SourceCommon)
            End If


            ' The fallback text is the BaseProductType enum name split by BreakSentenceCaseString.
            ' The translation key is the numeric template type, an underscore and the ID, so a
            ' type value of 3 and an ID of 12 give "3_12".
            ProdTypeName = DataAccess.TranslateMessage(BreakSentenceCaseString([Enum].GetName(GetType(ProductTypes), TempWindows(0).BaseProductType)), String.Format("{0:d}_{1}", TemplateTypes.ProductType, TempWindows(0).BaseProductTypeID), TranslationTables.HierarchyNodes, "DisplayName")

            '3.5.86 override and condition checks for the product type ommitting the ProductType node.
            If (Desc_OverrideSettings("UseFirstProductTypeAlways", False, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)) Then
                ' This replaces the translated base type with the raw, untranslated enum name of
                ' ProductType, not BaseProductType.
                ProdTypeName = [Enum].GetName(GetType(ProductTypes), TempWindows(0).ProductType)
            ElseIf (Desc_OverrideSettings("UseProductTypeOneWide", False, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)) Then 'did user want to avoid placing the product type in brackets when the windowset is 1 wide?
                ' The same replacement happens here, but only for sets one window wide.
                If (aWindowSet.NumberWide = 1) Then ProdTypeName = [Enum].GetName(GetType(ProductTypes), TempWindows(0).ProductType)
            End If

            ' The header takes the product type before its display override, spacing and "!"
            ' handling.
            DescriptionClass.AddProductHeaderInfo(ITEM_KEY_PRODUCT_TYPE, ProdTypeName)

            If DescriptionClass.IsAdditionalDescription Then
                ProdTypeName = Desc_OverrideValues("ProductTypeDisplay", ProdTypeName, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            Else
                ProdTypeName = Desc_OverrideValues("ProductTypeDisplay", ProdTypeName, DescGroup, SourceCommon)
            End If

            ' Spacing is applied after the override, so raw enum names picked above also get split
            ' into words.
            ProdTypeName = AddSpacesBetweenUCaseSegments(ProdTypeName)

            ' "!" removes the product type from the description text. The header has already
            ' received its value.
            If ProdTypeName = "!" Then ProdTypeName = Nothing

            ' The shape's fallback text comes from the window set's Shape, while the translation
            ' ID comes from the first window.
            ShapeName = DataAccess.TranslateMessage(BreakSentenceCaseString(aWindowSet.Shape.ToString), String.Format("{0:d}_{1}", TemplateTypes.ShapeType, TempWindows(0).ShapeID), TranslationTables.HierarchyNodes, "DisplayName")

            DescriptionClass.AddProductHeaderInfo("Shape", ShapeName)

            If DescriptionClass.IsAdditionalDescription Then
                ShapeName = Desc_OverrideValues("ShapeDisplay", ShapeName, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            Else
                ShapeName = Desc_OverrideValues("ShapeDisplay", ShapeName, DescGroup, SourceCommon)
            End If

            ShapeName = AddSpacesBetweenUCaseSegments(ShapeName)

            ' Rectangle and RightTriangle shapes are left out of the description text, though the
            ' header still keeps the shape name.
            Select Case CType(aWindowSet.Shape, WindowTypes)
                Case WindowTypes.Rectangle, WindowTypes.RightTriangle 'Methods take the form of (Width X Height)
                    ShapeName = Nothing
                Case Else
            End Select

            ' UnitType is declared outside the loop, so it is cleared here to stop one window
            ' set's value carrying into the next.
            UnitType = Nothing
            ' The unit type is read only from the first window of the set.
            If SharedLibrary.QnAHelpers.QuestionExists(TempWindows(0), ITEM_DISPLAY_UNIT_TYPE, ITEM_DISPLAY_UNIT_TYPE) Then '3.5.51 This is how the unit type question group is being referenced in the CS Source Code
                Dim oQ As Question = TempWindows(0).QuestionGroups(ITEM_DISPLAY_UNIT_TYPE).Questions(ITEM_DISPLAY_UNIT_TYPE)
                ' A question counts when it is visible or its common logic value is Conditional.
                ' The operation loop uses the same test.
                If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.Conditional Then
                    If Not oQ.CurrentAnswer Is Nothing Then
                        UnitType = oQ.CurrentAnswer.DisplayName
                    End If
                End If
                If Len(UnitType) > 0 Then
                    ' Any answer containing the exclusion text drops the unit type completely.
                    If UnitType.Contains(FULL_DESC_UNIT_TYPE_ANSWER_TO_EXCLUDE) Then UnitType = Nothing
                End If

                '3.5.86 when there is a unit type and and the replacement part is specified then use it on this window
                If Len(UnitType) > 0 AndAlso SharedLibrary.QnAHelpers.QuestionExists(TempWindows(0), ITEM_DISPLAY_UNIT_TYPE, "Replacement Part Location") Then
                    ' The replacement part location is appended after a space, so "A" and "B" give
                    ' "A B". It is added only when a unit type survived.
                    oQ = TempWindows(0).QuestionGroups(ITEM_DISPLAY_UNIT_TYPE).Questions("Replacement Part Location")
                    If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.Conditional Then
                        If Not oQ.CurrentAnswer Is Nothing Then
                            UnitType &= " " & oQ.CurrentAnswer.DisplayName
                        End If
                    End If

                End If
            End If


            '---------OPERATION
            Dim OpDelim As String = "/"

            ' The default delimiter is "/". An override of "!" keeps the space but drops the
            ' delimiter.
            If DescriptionClass.IsAdditionalDescription Then
                OpDelim = Desc_OverrideValues("OperationDelimiter", OpDelim, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            Else
                OpDelim = Desc_OverrideValues("OperationDelimiter", OpDelim, DescGroup, SourceCommon)
            End If

            ' Joins operation answers across every window of the set. For example, "XO" and "OX"
            ' give "XO / OX", or "XO OX" when the delimiter is "!".
            Dim OpName2 As String = Nothing
            ' All or nothing: a window with no question, a hidden question, no answer, or an empty
            ' or "!" answer clears the joined text and stops the loop.
            For Each win As AWindow In TempWindows
                Dim OpExists As Boolean = False
                Dim oQ As Question = SharedLibrary.GetOperationQuestion(win)
                If Not oQ Is Nothing Then
                    If oQ.Visible Or oQ.CommonLogicValue = CommonLogicValues.Conditional Then
                        If Not oQ.CurrentAnswer Is Nothing Then
                            OpExists = True
                            If Len(OpName2) > 0 Then
                                OpName2 &= " "
                                If OpDelim <> "!" Then OpName2 &= OpDelim & " "
                            End If

                            ' The answer's string value, after its override, is what gets joined.
                            Dim OpName3 As String = oQ.CurrentStringValue

                            If DescriptionClass.IsAdditionalDescription Then
                                OpName3 = Desc_OverrideValues("OperationAnswer", OpName3, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
                            Else
                                OpName3 = Desc_OverrideValues("OperationAnswer", OpName3, DescGroup, SourceCommon)
                            End If


                            ' A "!" override here empties the answer. That clears OpExists, so the
                            ' whole operation segment is dropped.
                            If OpName3 = "!" Then OpName3 = Nothing

                            If Len(OpName3) > 0 Then
                                OpName2 &= OpName3
                            Else
                                OpExists = False
                            End If
                        End If
                    End If
                End If
                If OpExists = False Then
                    OpName2 = Nothing
                    Exit For
                End If
            Next

            'OVERALL SIZE'
            Dim mStartW As Single = 0
            ' mEndW holds the width and mStartW the height, as set below.
            Dim mEndW As Single = 0
            ' Sets whose windows are all in the session use the window set's own dimensions.
            If windowsetMatchesSpec Then
                mEndW = aWindowSet.Width
                mStartW = aWindowSet.Height
            Else
                ' Otherwise the size is the furthest right and bottom edges measured from the
                ' first window's origin. For example, windows at StartX 0 with width 30 and StartX
                ' 30 with width 24 give mEndW = 54.
                For Each win As AWindow In TempWindows
                    If win.StartY + win.Height - TempWindows(0).StartY > mStartW Then
                        mStartW = win.StartY + win.Height - TempWindows(0).StartY
                    End If
                    If win.StartX + win.Width - TempWindows(0).StartX > mEndW Then
                        mEndW = win.StartX + win.Width - TempWindows(0).StartX
                    End If
                Next
            End If
            Dim ProdSize As String = Nothing
            ' The size text is built only when both dimensions are positive, so a zero size leaves
            ' ProdSize Nothing.
            If mEndW > 0 AndAlso mStartW > 0 Then '3.5.61 - added to fix bug #2281
                Dim WStartStr As String = Nothing
                Dim WEndStr As String = Nothing

                ' The default separator is "x", which gives text such as "36 x 48".
                Dim PSStart As String = "x"

                If DescriptionClass.IsAdditionalDescription Then
                    PSStart = Desc_OverrideValues("DimensionSeparator", PSStart, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
                Else
                    PSStart = Desc_OverrideValues("DimensionSeparator", PSStart, DescGroup, SourceCommon)
                End If


                Dim bUseDecimal As Boolean = True
                ' By default sizes are decimal and unrounded. Each setting can be changed through
                ' the override settings for this header.
                bUseDecimal = Desc_OverrideSettings("ReportAsDecimal", bUseDecimal, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)

                Dim bIsRounded As Boolean = False
                bIsRounded = Desc_OverrideSettings("RoundDimensions", bIsRounded, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)

                ' The default tolerance of "1/64" converts to 0.015625. It controls both rounding
                ' and fraction output.
                Dim fractionTolerance As String = "1/64"
                If DescriptionClass.IsAdditionalDescription Then
                    fractionTolerance = Desc_OverrideValues("FractionTolerance", fractionTolerance, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
                Else
                    fractionTolerance = Desc_OverrideValues("FractionTolerance", fractionTolerance, DescGroup, SourceCommon)
                End If

                Dim tolerance As Single = 0F
                ' A tolerance that does not convert to a number leaves tolerance at 0.
                If IsNumeric(GeneralMath.ConvertFractionToDecimal(fractionTolerance)) Then tolerance = GeneralMath.ConvertFractionToDecimal(fractionTolerance)

                ' The decimal path rounds to the nearest tolerance step only when rounding is on.
                ' The other path writes fractions within the tolerance. Width always comes first,
                ' so 36.5 by 48 gives "36.5 x 48".
                If bUseDecimal Then
                    If bIsRounded Then
                        mEndW = SharedLibrary.MathHelpers.Round(mEndW, tolerance, GeneralMath.RoundDirection.Nearest)
                        mStartW = SharedLibrary.MathHelpers.Round(mStartW, tolerance, GeneralMath.RoundDirection.Nearest)
                    End If
                    WStartStr = mEndW.ToString
                    WEndStr = mStartW.ToString
                Else
                    WStartStr = GeneralMath.ConvertDecimalToFraction(mEndW, tolerance)
                    WEndStr = GeneralMath.ConvertDecimalToFraction(mStartW, tolerance)
                End If

                ' The separator is padded with single spaces.
                ProdSize = WStartStr & " " & PSStart & " " & WEndStr

                '3.5.51 add the dimension info to the product size
                'Get Size Attributes for Size Additional Dimensions
                Dim adlCounter As Integer = 1
                ' Reads AdditionalWindowsetDimensions attributes from the first window with keys
                ' "1", "2" and so on. The loop stops at the first empty value, so a gap in the
                ' numbering hides any entries after it.
                Dim ValidFlag As Boolean = True
                Dim adlList As String = ""
                While ValidFlag = True
                    Dim Val1 As String = Nothing

                    Dim Tab2 As String = DescriptionClass.AttrTableGroupSettings
                    Val1 = TempWindows(0).LookupAttribute(Tab2, PRODUCT_SECTION_NAME, "AdditionalWindowsetDimensions", adlCounter.ToString)

                    If VB.Len(Val1) = 0 Then
                        ValidFlag = False
                    Else
                        ' The names are joined with ":" and split again below.
                        If VB.Len(adlList) > 0 Then adlList &= ":"
                        adlList &= Val1
                    End If

                    adlCounter += 1
                End While
                Dim adlArray As String() = Split(adlList, ":")
                Dim resList As String = Nothing
                For Each dimName As String In adlArray
                    ' Named dimensions that are missing from the window set or not visible are
                    ' skipped.
                    Dim addDim As Dimension = aWindowSet.Dimensions(dimName)
                    If Not addDim Is Nothing Then
                        If addDim.Visible Then
                            Dim aDesc As String = Nothing
                            If DescriptionClass.IsAdditionalDescription Then
                                aDesc = Desc_Dimension_AnswerDisplay(addDim, SourceCommon, DescGroup, DescriptionClass)
                            Else
                                aDesc = Desc_Dimension_AnswerDisplay(addDim, SourceCommon, DescGroup)
                            End If
                            ' Empty or "!" answers are left out. The rest are joined with ", ".
                            If VB.Len(aDesc) > 0 AndAlso aDesc <> "!" Then
                                If VB.Len(resList) > 0 Then resList &= ", "
                                resList &= aDesc
                            End If
                        End If
                    End If
                Next
                If VB.Len(resList) > 0 Then
                    ' Extra dimensions follow the base size, for example "36 x 48, Leg 12".
                    ProdSize &= ", " & resList
                End If

            End If

            ' Segments are appended in a fixed order: series, product type, shape, unit type,
            ' operation, size. Each non-empty, included segment is separated by one space.
            Dim oDS As New NonCS_Description.clsSubDescription

            Dim bIncludeSeries As Boolean = True
            bIncludeSeries = Desc_OverrideSettings("IncludeSeries", bIncludeSeries, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            ' Each segment can be replaced per window set by
            ' Desc_OverrideDescriptionProductSegment before its Include setting is checked.
            SeriesName = Desc_OverrideDescriptionProductSegment("Series", SeriesName, aWindowSet, SourceCommon)
            If VB.Len(SeriesName) > 0 Then
                If bIncludeSeries Then
                    If VB.Len(oDS.Desc) > 0 Then
                        oDS.Desc &= " "
                    End If
                    oDS.Desc &= SeriesName
                End If
            End If

            Dim bIncludeProductType As Boolean = True
            bIncludeProductType = Desc_OverrideSettings("IncludeProductType", bIncludeProductType, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            ProdTypeName = Desc_OverrideDescriptionProductSegment(ITEM_DISPLAY_PRODUCT_TYPE, ProdTypeName, aWindowSet, SourceCommon)
            If VB.Len(ProdTypeName) > 0 Then
                If bIncludeProductType Then
                    If VB.Len(oDS.Desc) > 0 Then
                        oDS.Desc &= " "
                    End If
                    oDS.Desc &= ProdTypeName
                End If
            End If

            Dim bIncludeShape As Boolean = True
            bIncludeShape = Desc_OverrideSettings("IncludeShape", bIncludeShape, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            ShapeName = Desc_OverrideDescriptionProductSegment("Shape", ShapeName, aWindowSet, SourceCommon)
            If VB.Len(ShapeName) > 0 Then
                If bIncludeShape Then
                    If VB.Len(oDS.Desc) > 0 Then
                        oDS.Desc &= " "
                    End If
                    oDS.Desc &= ShapeName
                End If
            End If

            ' Unit type has no Include setting and appears whenever it is non-empty.
            UnitType = Desc_OverrideDescriptionProductSegment(ITEM_DISPLAY_UNIT_TYPE, UnitType, aWindowSet, SourceCommon)
            If VB.Len(UnitType) > 0 Then
                If VB.Len(oDS.Desc) > 0 Then
                    oDS.Desc &= " "
                End If
                oDS.Desc &= UnitType
            End If

            Dim bIncludeOperation As Boolean = True
            bIncludeOperation = Desc_OverrideSettings("IncludeOperation", bIncludeOperation, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            OpName2 = Desc_OverrideDescriptionProductSegment("Operation", OpName2, aWindowSet, SourceCommon)
            ' The operation header is recorded after the segment override and regardless of
            ' IncludeOperation.
            DescriptionClass.AddProductHeaderInfo("Operation", OpName2)
            If VB.Len(OpName2) > 0 Then
                If bIncludeOperation Then
                    If VB.Len(oDS.Desc) > 0 Then
                        oDS.Desc &= " "
                    End If
                    oDS.Desc &= OpName2
                End If
            End If

            Dim bIncludeOldSize As Boolean = True
            ' The size header and inclusion both come from the override settings, and the size
            ' header is recorded even when IncludeOASize is off.
            bIncludeOldSize = Desc_OverrideSettings("IncludeOASize", bIncludeOldSize, DescGroup.HeaderBackEndName, DescriptionClass, SourceCommon)
            ProdSize = Desc_OverrideDescriptionProductSegment("Size", ProdSize, aWindowSet, SourceCommon)
            DescriptionClass.AddProductHeaderInfo("OASize", ProdSize)
            If VB.Len(ProdSize) > 0 Then
                If bIncludeOldSize Then
                    If VB.Len(oDS.Desc) > 0 Then
                        oDS.Desc &= " "
                    End If
                    oDS.Desc &= ProdSize
                End If
            End If

            ' ID and Unique_IDs are the same per-set counter.
            oDS.ID = counter.ToString
            oDS.Unique_IDs = counter.ToString
            DescGroup.SubDescList.Add(oDS)

            counter += 1
        Next

        ' Returns the same group object that was passed in, now filled.
        Return DescGroup
    End Function

    ''' <summary>
    ''' Gathers per-window dimension descriptions through a dictionary and appends its groups to the
    ''' caller's list. The list is changed in place and returned.
    ''' </summary>
    Public Function Desc_GetWindowDimensionData(ByVal SourceCommon As MIREVELCommon, ByVal DescriptionClass As NonCS_Description.clsDescription, ByVal DescGroupList As List(Of NonCS_Description.clsDescriptionGroup)) As List(Of NonCS_Description.clsDescriptionGroup)

        Dim DescList As New Dictionary(Of String, NonCS_Description.clsDescriptionGroup)
        If DescriptionClass Is Nothing Then DescriptionClass = New NonCS_Description.clsDescription
        Dim counter As Integer = 1
        ' Window_Counter is 1-based. Skipped windows keep their number, so each ID matches the
        ' window's position in SourceCommon.Windows.
        For Window_Counter As Integer = counter To SourceCommon.Windows.Count
            Dim thePWindow As AWindow = SourceCommon.Windows(Window_Counter - 1)
            ' An empty RestrictedUnits means every window is described.
            If DescriptionClass.RestrictedUnits.Count = 0 OrElse (DescriptionClass.RestrictedUnits.Contains(thePWindow)) Then
                DescList = Desc_GetDimensionAnswerData(NonCS_Description.ParentObjectType.Window, Window_Counter, SourceCommon, thePWindow, DescList, DescriptionClass)
            End If
        Next
        ' Every window uses the same dictionary key, so at most one group is appended.
        For Each kvp As KeyValuePair(Of String, NonCS_Description.clsDescriptionGroup) In DescList
            DescGroupList.Add(kvp.Value)
        Next
        Return DescGroupList
    End Function

    ''' <summary>
    ''' Adds one sub-description of dimension answers for a window or sub-unit into the dictionary
    ''' entry for the window dimensions section. It also feeds each custom description list.
    ''' </summary>
    Public Function Desc_GetDimensionAnswerData(ByVal ParentObject As NonCS_Description.ParentObjectType, ByVal WindowCounter As Integer, ByVal SourceCommon As MIREVELCommon, ByVal oW As AWindow, ByVal DictionaryList As Dictionary(Of String, NonCS_Description.clsDescriptionGroup), ByVal DescriptionClass As NonCS_Description.clsDescription) As Dictionary(Of String, NonCS_Description.clsDescriptionGroup)

        Dim SubUnit As AWindow = Nothing

        If ParentObject = ParentObjectType.SubUnit Then SubUnit = oW
        Dim BackEndName As String = WINDOW_DIMENSIONS_SECTION_NAME
        Dim AppendToDictionary As Boolean = True
        Dim thedGroup As NonCS_Description.clsDescriptionGroup = New NonCS_Description.clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)

        ' Reusing the existing group lets every window's line collect in one group. Only a new
        ' group gets its header name set here.
        If DictionaryList.ContainsKey(BackEndName) Then
            thedGroup = DictionaryList(BackEndName)
            AppendToDictionary = False
        Else
            thedGroup = New NonCS_Description.clsDescriptionGroup(SourceCommon, DescriptionClass.AttrTableOverallSettings, Me)
            thedGroup.HeaderBackEndName = BackEndName
        End If

        Dim CurSubDesc As NonCS_Description.clsSubDescription = New NonCS_Description.clsSubDescription

        If ParentObject = ParentObjectType.Window Then
            CurSubDesc.ID = WindowCounter.ToString
            CurSubDesc.Unique_IDs = WindowCounter.ToString
        ElseIf ParentObject = ParentObjectType.SubUnit Then
            ' The sub-unit ID is the window counter followed by the sub-unit name with the glass
            ' prefix removed, then trimmed. A name that is only the prefix gives "2" for counter
            ' 2.
            CurSubDesc.ID = WindowCounter & " " & VB.Replace(SubUnit.SubUnitName, SEGMENT_PREFIX_GLASS, "")
            CurSubDesc.ID = VB.Trim(CurSubDesc.ID)
            CurSubDesc.Unique_IDs = WindowCounter & " " & VB.Replace(SubUnit.SubUnitName, SEGMENT_PREFIX_GLASS, "")
            CurSubDesc.Unique_IDs = VB.Trim(CurSubDesc.Unique_IDs)
        End If

        Dim AddLine As Boolean = False
        For Each od As Dimension In oW.Dimensions

            ' For each custom description key, a hierarchy lookup gives the answer key. Only keys
            ' that parse as integers produce an item.
            If DescriptionClass.CustomDescriptionList.Count > 0 Then
                For Each key As Integer In DescriptionClass.CustomDescriptionList.Keys
                    Dim sAnswerKey As String = HierarchyTableLookup(KeysList(oW), key, thedGroup.HeaderBackEndName, od.BackendName, SourceCommon)
                    Dim nAnswerKey As Integer
                    If Integer.TryParse(sAnswerKey, nAnswerKey) Then
                        Dim UKs As List(Of String) = KeysList(oW)
                        Dim Op4 As String = ""
                        Dim Counter As Integer = 0
                        Dim bAssignedCommonValue As Boolean = False
                        ' The option-settings table is switched to this key while its answer is
                        ' built, then restored. Without the restore, later keys and the main
                        ' description would read the wrong table.
                        Dim oldOSacrvstring As String = DescriptionClass.AttrTableOptionSettings 'Save the previous value of attr table manipulated here
                        DescriptionClass.AttrTableOptionSettings = key.ToString 'Must reset this for each custom description list that is calculated below

                        If od.Visible Or od.CommonLogicValue = CommonLogicValues.Conditional Then
                            Dim val1 As String = ""
                            Dim val2 As String = ""
                            GetDimensionAndAnswerLookupValues(od, val1, val2, "")
                            ' The dimension's lookup values choose the first table entry for this
                            ' key, and that entry is passed on to the answer display.
                            Dim Opc As String = GetFirstTableEntry(UKs, key, val1, val2)
                            Dim custDesc As String = Desc_Dimension_AnswerDisplay(od, SourceCommon, Opc, DescriptionClass)
                            ' The item is stored under the answer key and tagged with the window
                            ' number.
                            DescriptionClass.CustomDescriptionList(key).AddItem(nAnswerKey, custDesc, WindowCounter)
                        End If

                        DescriptionClass.AttrTableOptionSettings = oldOSacrvstring
                    End If
                Next
            End If

            ' The main description uses the same visible-or-Conditional test as the custom lists.
            If od.Visible Or od.CommonLogicValue = CommonLogicValues.Conditional Then

                Dim g1 As String = ""

                If DescriptionClass.IsAdditionalDescription Then
                    g1 = Desc_Dimension_AnswerDisplay(od, SourceCommon, thedGroup.HeaderBackEndName, DescriptionClass)
                Else
                    g1 = Desc_Dimension_AnswerDisplay(od, SourceCommon, thedGroup)
                End If

                ' A "!" anywhere in the answer skips the dimension completely, including the
                ' line-end update.
                If VB.InStr(g1, "!") = 0 Then
                    ' Separators go before each non-empty answer after the first. SplitLines gives
                    ' a line break only. A line-ending previous dimension gives "," and a line
                    ' break. Otherwise ", " is used, so "W 36" and "H 48" give "W 36, H 48".
                    If VB.Len(g1) > 0 Then
                        If VB.Len(CurSubDesc.Desc) > 0 Then
                            If thedGroup.SplitLines = True Then
                                CurSubDesc.Desc &= vbCrLf
                            ElseIf AddLine Then
                                CurSubDesc.Desc &= "," & vbCrLf
                            Else
                                CurSubDesc.Desc &= ", "
                            End If
                        End If
                    End If
                    CurSubDesc.Desc &= g1

                    ' The EndsLine override defaults to the dimension's back-end name, and only a
                    ' trimmed, case-insensitive "TRUE" sets AddLine. An empty answer after a
                    ' line-ending dimension keeps AddLine True, so the break moves to the next
                    ' displayed dimension.
                    If thedGroup.SplitLines = False AndAlso (VB.Len(g1) > 0 Or AddLine = False) Then
                        If DescriptionClass.IsAdditionalDescription Then
                            AddLine = Desc_OverrideValues("EndsLine", od.BackendName, thedGroup.HeaderBackEndName, DescriptionClass, SourceCommon).Trim.ToUpper = "TRUE"
                        Else
                            AddLine = Desc_OverrideValues("EndsLine", od.BackendName, thedGroup, SourceCommon).Trim.ToUpper = "TRUE"
                        End If
                    End If
                End If
            End If
        Next

        ' The order is set to 20 on every call, whether the group is new or reused.
        thedGroup.Order = 20
        thedGroup.SubDescList.Add(CurSubDesc)

        ' New groups are added. Existing ones are written back under the same key.
        If AppendToDictionary = True Then
            DictionaryList.Add(BackEndName, thedGroup)
        Else
            DictionaryList.Item(BackEndName) = thedGroup
        End If

        Return DictionaryList

    End Function

End Class
