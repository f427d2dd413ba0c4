Option Explicit On
Option Strict On

Imports WeltaRia.PKLibrary.NonCS_Description 'Description Rules
Imports WeltaRia
Imports WeltaRia.VSAPKLibrary
Imports System.Xml
Imports PKDataAccess 'Pricing

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

    Partial Public Class Description

        Private m_sName As String = String.Empty
        Private m_sText As String = String.Empty
        Private m_bIsRulesBased As Boolean = False
        ''' <summary>
        ''' -1 marks a description that has no template; only the rules-based constructor sets it.
        ''' </summary>
        Private m_iDescriptionTemplateID As Integer = -1
        Private m_bIsSwitchTarget As Boolean = False

        Public Property Text() As String
            Get
                Return Me.m_sText
            End Get
            Set(ByVal value As String)
                Me.m_sText = value
            End Set
        End Property

        Public Property IsLineItemDescription() As Boolean
            Get
                Return m_bIsLineItemDescription
            End Get
            Set(ByVal value As Boolean)
                m_bIsLineItemDescription = value
            End Set
        End Property

        Public ReadOnly Property IsFullDescription() As Boolean
            Get
                Return Me.m_bIsFullDescription
            End Get
        End Property

        Public Property RestrictedUnits() As List(Of AWindow)
            Get
                Return Me.m_lstRestrictedUnits
            End Get
            Set(ByVal value As List(Of AWindow))
                Me.m_lstRestrictedUnits = value
            End Set
        End Property

        Public Property RestrictedWindowsets() As List(Of AWindowset)
            Get
                Return Me.m_lstRestrictedWindowsets
            End Get
            Set(ByVal value As List(Of AWindowset))
                Me.m_lstRestrictedWindowsets = value
            End Set
        End Property

        Public Property RestrictedWrappings() As List(Of MIREVELWrapping)
            Get
                Return Me.m_lstRestrictedWrappings
            End Get
            Set(ByVal value As List(Of MIREVELWrapping))
                Me.m_lstRestrictedWrappings = value
            End Set
        End Property
        Public Property LineFeedsBetweenSections() As Integer
            Get
                Return Me.m_iLineFeedsBetweenSections
            End Get
            Set(ByVal value As Integer)
                m_iLineFeedsBetweenSections = value
            End Set
        End Property

        Public Property Sections() As DescriptionSectionList
            Get
                Return Me.m_lstSections
            End Get
            Set(ByVal value As DescriptionSectionList)
                Me.m_lstSections = value
            End Set
        End Property

        Public Property ShowSectionHeaders() As Boolean
            Get
                Return Me.m_bShowSectionHeaders
            End Get
            Set(ByVal value As Boolean)
                Me.m_bShowSectionHeaders = value
            End Set
        End Property

        Public Property AllEndLines() As Boolean
            Get
                Return Me.m_bAllEndLines
            End Get
            Set(ByVal value As Boolean)
                Me.m_bAllEndLines = value
            End Set
        End Property

        Public Property SectionDelimeter() As String
            Get
                Return Me.m_sSectionDelimeter
            End Get
            Set(ByVal value As String)
                Me.m_sSectionDelimeter = value
            End Set
        End Property

        Public ReadOnly Property OverallTable() As List(Of AttributeRecord)
            Get
                Return Me.m_lstOverallTable
            End Get
        End Property
        Public ReadOnly Property SectionTable() As List(Of AttributeRecord)
            Get
                Return Me.m_lstSectionTable
            End Get
        End Property
        Public ReadOnly Property ItemTable() As List(Of AttributeRecord)
            Get
                Return Me.m_lstItemsTable
            End Get
        End Property
        Public ReadOnly Property ConditionTable() As List(Of AttributeRecord)
            Get
                Return Me.m_lstConditionsTable
            End Get
        End Property

        Public Property LineLimit() As Integer
            Get
                Return Me.m_iLineLimit
            End Get
            Set(ByVal value As Integer)
                Me.m_iLineLimit = value
            End Set
        End Property


#Region " Constructors "

        Public Sub New()
            m_sName = LINE_ITEM_DESCRIPTION_FIELD_NAME
            m_bIsLineItemDescription = False
            m_bIsFullDescription = True
            m_lstSections = New DescriptionSectionList()
            m_bShowSectionHeaders = True
            m_bAllEndLines = False
            m_iLineFeedsBetweenSections = 1

            m_lstOverallTable = New List(Of AttributeRecord)
            m_lstSectionTable = New List(Of AttributeRecord)
            m_lstItemsTable = New List(Of AttributeRecord)
            m_lstConditionsTable = New List(Of AttributeRecord)

            m_lstRestrictedUnits = New List(Of AWindow)
            m_lstRestrictedWindowsets = New List(Of AWindowset)
            m_lstRestrictedWrappings = New List(Of MIREVELWrapping)

            m_sSectionDelimeter = String.Empty
            ' -1 means no limit. PrintDescription treats any value of 0 or less the same way.
            m_iLineLimit = -1
        End Sub 'New

        'Creates a basic description with just an input file and no rules.
        Public Sub New(ByVal DescriptionName As String)
            Me.New()
            m_sName = DescriptionName
        End Sub 'New

        'Creates a non-basic description with just a DTID and no rules.
        Public Sub New(ByVal DescriptionName As String, ByVal DescriptionTemplateID As Integer)
            ' Rules-based descriptions print without headers or blank lines between sections, and
            ' every item ends its line.
            Me.New()
            m_sName = DescriptionName
            m_bIsFullDescription = False
            m_iLineFeedsBetweenSections = 0
            m_bShowSectionHeaders = False
            m_iDescriptionTemplateID = DescriptionTemplateID
            m_bIsRulesBased = True
            m_bAllEndLines = True
            UpdateNameAndIsLIDescription(DescriptionName)
        End Sub 'New

        'Creates a non-basic description with just an overall and conditional table and no rules.
        Public Sub New(ByVal descriptionName As String, ByVal overallTableID As Integer, ByVal conditionalTableID As Integer, _
                       ByVal descDataAccess As PKDataAccess)
            ' Not rules-based and not full. Items come from the overall table, and sections are
            ' joined on one line by a space.
            Me.New(descriptionName)

            m_bIsFullDescription = False
            m_iLineFeedsBetweenSections = 0
            m_bShowSectionHeaders = False
            m_lstOverallTable = LoadAttributeTable(overallTableID, descDataAccess)
            m_lstConditionsTable = LoadAttributeTable(conditionalTableID, descDataAccess)
            m_sSectionDelimeter = " "
            UpdateNameAndIsLIDescription(descriptionName)
        End Sub

        'Creates a full description with input tables
        Public Sub New(ByVal descriptionName As String, ByVal overallTableID As Integer, ByVal sectionTableID As Integer, _
                       ByVal itemTableID As Integer, ByVal conditionalTableID As Integer, ByVal descDataAccess As PKDataAccess)
            ' Keeps the full-description defaults of the basic constructor: headers shown and one
            ' line feed between sections.
            Me.New(descriptionName)

            m_lstOverallTable = LoadAttributeTable(overallTableID, descDataAccess)
            m_lstSectionTable = LoadAttributeTable(sectionTableID, descDataAccess)
            m_lstItemsTable = LoadAttributeTable(itemTableID, descDataAccess)
            m_lstConditionsTable = LoadAttributeTable(conditionalTableID, descDataAccess)
            UpdateNameAndIsLIDescription(descriptionName)
        End Sub

#End Region 'Constructors 

        ''' <summary>
        ''' returns a dictionary of new Descriptions to create based upon the Name/TableID 
        ''' specified in the Name/Value fields of the OverallTable.  This table is only used
        ''' in NonRules Basic descriptions.  The dictionary that is returned contains the Name
        ''' of the description as the key, with another dictionary containing the TableID for each 
        ''' of the different description table types as the value.
        ''' </summary>
        ''' <remarks>Description Tables can only be used once, and the first instance that is found is
        ''' the ID that is used.</remarks>
        Public Function GetOtherDescriptionsToCreate() As Dictionary(Of String, Dictionary(Of Integer, Integer))
            Dim rtnDictionary As New Dictionary(Of String, Dictionary(Of Integer, Integer))

            ''Find the record in the table with the Invariant Criteria
            Dim Q = From AttRecord In Me.m_lstOverallTable _
                    Where AttRecord.Invariant _
                    Select AttRecord

            Dim toRemove As New List(Of AttributeRecord)

            ' Every invariant record is queued for removal, including ones skipped because they
            ' have no usable colon or no numeric AttrValue.
            For Each Record In Q

                Dim availDesc = Record.Attr3
                Dim indexOfColon = availDesc.IndexOf(":")

                ' A colon at index 0, or no colon at all, gives -1 or 0 here, so the record adds
                ' no description. For example, "Bay:X" gives the name "Bay" and the table name
                ' "X".
                If indexOfColon > 0 Then
                    'Make sure there is a colon that isn't the first character,
                    'get the new Description Name from the first part of the string.
                    Dim newDescName = availDesc.Substring(0, indexOfColon)
                    Dim tableName = availDesc.Substring(indexOfColon + 1)

                    'Get the Description Dictionary if it exists, or add it if it doesn't
                    Dim curDescOverride As Dictionary(Of Integer, Integer) = Nothing
                    ' The description entry is created before AttrValue is parsed. If the parse
                    ' fails, the name still maps to an empty dictionary, and that also blocks a
                    ' later non-invariant record with the same name.
                    If rtnDictionary.ContainsKey(newDescName) Then
                        curDescOverride = rtnDictionary(newDescName)
                    Else
                        curDescOverride = New Dictionary(Of Integer, Integer)
                        rtnDictionary.Add(newDescName, curDescOverride)
                    End If

                    Dim tableValue = Record.AttrValue
                    Dim tableId As Integer
                    If Integer.TryParse(tableValue, tableId) Then
                        'Since we need to check each output table, DON'T define a new DescriptionTable
                        'where you check once, add a new Table and break out of the routine (ex. your CS example)
                        Select Case tableName.ToUpper
                            Case FULL_DESC_OVERALL_TABLE_NAME
                                ' The first table ID found for each table type wins; later records
                                ' naming the same type are ignored.
                                If Not curDescOverride.ContainsKey(CInt(DescriptionTableType.Overall)) Then _
                                    curDescOverride.Add(CInt(DescriptionTableType.Overall), tableId)
                            Case FULL_DESC_SECTION_TABLE_NAME
                                If Not curDescOverride.ContainsKey(CInt(DescriptionTableType.Section)) Then _
                                    curDescOverride.Add(CInt(DescriptionTableType.Section), tableId)
                            Case FULL_DESC_ITEM_TABLE_NAME
                                If Not curDescOverride.ContainsKey(CInt(DescriptionTableType.Item)) Then _
                                    curDescOverride.Add(CInt(DescriptionTableType.Item), tableId)
                            Case FULL_DESC_CONDITION_TABLE_NAME
                                If Not curDescOverride.ContainsKey(CInt(DescriptionTableType.Condition)) Then _
                                    curDescOverride.Add(CInt(DescriptionTableType.Condition), tableId)
                        End Select
                    End If
                End If

                'Ok.. mark it for removal
                toRemove.Add(Record)
            Next

            'ok.. Peel through the dictionary.. Makes sure that Conditions table gets added to the end
            'of any Sections that would be getting added from an Override Description.  If no Conditions
            'table is found, this will add conditions with a table value of 0 so it gets treated as a version 3
            'backward compatability issue.
            For Each dictValue As Dictionary(Of Integer, Integer) In rtnDictionary.Values()
                ' Exactly three table types with no Condition means Overall, Section and Item. A
                ' Condition ID of 0 is added only in that case. Descriptions with fewer types are
                ' left as they are.
                If dictValue.Count = 3 Then
                    If Not dictValue.ContainsKey(CInt(DescriptionTableType.Condition)) Then
                        dictValue.Add(CInt(DescriptionTableType.Condition), 0)
                    End If
                End If
            Next

            'Find the records in the table without the Invariant Criteria
            Dim Q2 = From AttRecord In Me.m_lstOverallTable _
                     Where Not AttRecord.Invariant _
                     Select AttRecord

            For Each Record In Q2
                Dim availDesc = Record.Attr3
                ' A name already added from an invariant record, or from an earlier non-invariant
                ' record, is not overwritten.
                If Not rtnDictionary.ContainsKey(availDesc) Then
                    Dim sectionId, tableId As Integer
                    If Integer.TryParse(Record.AttrValue, tableId) Then
                        ' The result of this parse is ignored. A non-numeric Attr2 leaves
                        ' sectionId at 0, and the Section entry is still added.
                        Integer.TryParse(Record.Attr2, sectionId)
                        Dim newTableDict = New Dictionary(Of Integer, Integer)
                        newTableDict.Add(CInt(DescriptionTableType.Overall), tableId)
                        newTableDict.Add(CInt(DescriptionTableType.Section), sectionId)
                        rtnDictionary.Add(availDesc, newTableDict)
                    End If
                End If
                toRemove.Add(Record)
            Next

            'List of tables to remove from the overall list.
            For Each record In toRemove
                m_lstOverallTable.Remove(record)
            Next

            Return rtnDictionary
        End Function




#Region " Add Description Item "

        'Questions
        Public Overloads Sub AddQuestion(ByVal SourceGroup As QuestionGroup, ByVal SegmentKey As Object, _
                                     ByVal KeyType As SegmentKeyType, ByVal SegmentIndex As Integer, _
                                     ByVal VisualIndicator As String, _
                                     ByVal PrevPrefixes As Stack(Of KeyValuePair(Of AWindow, String)), _
                                     ByVal QuestionToAdd As Question, ByVal Order As Nullable(Of Integer), _
                                     ByVal Visibility As Nullable(Of Boolean))

            Dim customWrappingGrpName As String = SourceGroup.BackendName
            Dim customWrappingGrpDispName As String = SourceGroup.Name

            'Check to see if the SegmentKey is a wrapping.
            If KeyType = SegmentKeyType.Wrapping Then
                'This is a portion used by Custom Wrappings, 
                'using unique segment names based upon wrapping names.
                customWrappingGrpName = WRAPPING_SECTION_NAME_PREFIX & customWrappingGrpName
                customWrappingGrpDispName = WRAPPING_SECTION_NAME_PREFIX & customWrappingGrpDispName


                'Ok.. So if the Parent Unit is a Custom Wrapping, then the 
                'customWrappingGrpName will be used for the SectionName 
                'and customWrappingGrpDispName will be used for the SectionDisplayName
                'and all Questions and Attributes will be tied to the SegmentKey 
                'which I think is going to be whatever key the wrapping was attached to.
            End If


            AddQuestion(customWrappingGrpName, customWrappingGrpDispName, QuestionToAdd, _
                    SegmentKey, KeyType, SegmentIndex, VisualIndicator, Order, PrevPrefixes, Visibility)

        End Sub

        Public Overloads Sub AddQuestion(ByVal SectionName As String, ByVal SegmentKey As Object, _
                                         ByVal KeyType As SegmentKeyType, ByVal SegmentIndex As Integer, _
                                         ByVal VisualIndicator As String, _
                                         ByVal QuestionToAdd As Question, ByVal Order As Nullable(Of Integer), _
                                         ByVal Visibility As Nullable(Of Boolean))

            AddQuestion(SectionName, SectionName, _
                        QuestionToAdd, SegmentKey, KeyType, SegmentIndex, VisualIndicator, Order, New Stack(Of KeyValuePair(Of AWindow, String)), Visibility)
        End Sub

        ''' <summary>
        ''' This is the function that actually adds the question to the ItemCollection.  
        ''' </summary>
        Public Overloads Sub AddQuestion(ByVal SectionBackendName As String, ByVal SectionName As String, _
                                         ByVal QuestionToAdd As Question, ByVal QuestionSource As Object, _
                                         ByVal QuestionSourceType As SegmentKeyType, ByVal QuestionSourceIndex As Integer, _
                                         ByVal VisualIndicator As String, ByVal Order As Nullable(Of Integer), _
                                         ByVal PrevPrefixes As Stack(Of KeyValuePair(Of AWindow, String)), _
                                         ByVal Visibility As Nullable(Of Boolean))
            'First, make sure we have a question.
            If m_bIsRulesBased AndAlso QuestionToAdd Is Nothing Then Exit Sub

            'Set some variables to the description's DisplayName and BackendName
            Dim iOrder As Integer 'This is the order that is pulled from the rbGroup.
            Dim tmpItemKeyID As String = QuestionToAdd.BackendName
            Dim tmpItemKeyDisplay As String = QuestionToAdd.DisplayName
            Dim ItVisible As Boolean

            ' Full descriptions take every question. OrElse short-circuits, so UsesItem is not
            ' called and iOrder stays 0; it is discarded below anyway.
            If m_bIsFullDescription OrElse Me.UsesItem(SectionBackendName, tmpItemKeyID, iOrder) Then

                'Set some variables to the displayValue and BackendValue of the Answer
                'Set up a string for the DisplayValue of the Answer
                Dim tmpBackendValue As String = String.Empty
                Dim tmpDisplayValue As String = String.Empty


                'Let's find the answer value for each type of question (Multiplechoice, etc)
                Dim Aws As Answer
                Dim flt As Single
                Select Case QuestionToAdd.QuestionType
                    Case QuestionTypes.MultiChoiceText, QuestionTypes.Custom
                        Aws = QuestionToAdd.CurrentAnswer
                        If Aws IsNot Nothing Then
                            tmpBackendValue = Aws.BackendName
                            tmpDisplayValue = Aws.DisplayName
                        End If
                    Case QuestionTypes.FreeNumeric
                        flt = QuestionToAdd.CurrentFloatValue
                        ' Single.ToString uses the current culture, so 1.5 can print as "1,5" and
                        ' the backend value differs by locale.
                        tmpBackendValue = flt.ToString
                        tmpDisplayValue = tmpBackendValue
                    Case QuestionTypes.Text
                        tmpBackendValue = QuestionToAdd.CurrentStringValue
                        tmpDisplayValue = tmpBackendValue
                End Select

                'Here, I need to find out if the question being used is in the rbGroup
                'or not, so that I can figure out what Order to assign to it, instead of the QuestionToAdd.Order


                'if it is a FullDesciption, get rid of the Order completely so it doesn't get sorted.
                'set the section name and section display name to be the FullDescription specific Name and DisplayName.
                'this removes it from the original sort order from the database
                Dim itemOrder As Nullable(Of Integer)
                itemOrder = CInt(iOrder)

                If m_bIsFullDescription Then
                    itemOrder = Nothing
                Else 'Otherwise, set the section NAme to Section - Item
                    'Set the section name to be the SectionBackend and the item name
                    SectionBackendName = String.Format("{0} - {1}", SectionBackendName, tmpItemKeyID)
                    SectionName = SectionBackendName
                End If

                If m_bIsRulesBased Then
                    'if the QuestionToAdd.Order is > 0, it is from a wrapping question, question selector or customization and we should use it.
                    If iOrder = 0 AndAlso Order.HasValue AndAlso Order.Value > 0 Then
                        itemOrder = Order.Value
                    End If
                    'Visibility should be set by the calling method.
                    ItVisible = Visibility.Value
                Else 'Need to check that we are using the CurrentVisibility and Question's Visibility
                    If Visibility.HasValue Then
                        ItVisible = Visibility.Value
                    Else
                        ItVisible = QuestionToAdd.Visible
                    End If
                    'Added 4/28/2010 so that Every Item shows up in the LineItem Compare report
                    'From PKWorkbench
                    If Not m_bIsFullDescription Then
                        ItVisible = True
                    End If

                End If

                AddItem(SectionBackendName, SectionName, itemOrder, QuestionSource, QuestionSourceType, QuestionSourceIndex, _
                         VisualIndicator, PrevPrefixes, tmpItemKeyID, tmpBackendValue, tmpItemKeyDisplay, tmpDisplayValue, _
                         ItVisible, ItemDisplayType.KeyAndValue, Nothing, ItemType.Question)
            End If

        End Sub

        'Dimensions
        Public Overloads Sub AddDimension(ByVal SectionName As String, ByVal SegmentKey As Object, _
                                          ByVal KeyType As SegmentKeyType, ByVal SegmentIndex As Integer, _
                                          ByVal VisualIndicator As String, _
                                          ByVal DimensionToAdd As Dimension, _
                                          ByVal PrevPrefixes As Stack(Of KeyValuePair(Of AWindow, String)), _
                                          ByVal Order As Nullable(Of Integer), _
                                          ByVal Visibility As Nullable(Of Boolean))

            'Dimensions are always their own go.

            If m_bIsRulesBased AndAlso DimensionToAdd Is Nothing Then Exit Sub

            'Set some variables to the description's DisplayName and DisplayValue and BackendName and Backend Value
            Dim iOrder As Integer 'This is the order that is pulled from the DescriptionTemplate 
            Dim tmpItemKeyID As String = DimensionToAdd.BackendName
            Dim tmpItemKeyDisplay As String = DimensionToAdd.DisplayName

            'Set some variables to the displayValue and BackendValue of the Answer
            'Set up a string for the DisplayValue of the Answer
            Dim tmpBackendValue As String = String.Empty
            Dim tmpDisplayValue As String = String.Empty

            If m_bIsFullDescription OrElse Me.UsesItem(SectionName, tmpItemKeyID, iOrder) Then

                'Let's find the answer value for each type of question (Multiplechoice, etc)
                Dim Aws As Answer
                Dim ItVisible As Boolean
                Dim flt As Single
                Select Case DimensionToAdd.QuestionType
                    Case QuestionTypes.MultiChoiceText, QuestionTypes.Custom
                        Aws = DimensionToAdd.CurrentAnswer
                        If Aws IsNot Nothing Then
                            tmpBackendValue = Aws.BackendName
                            tmpDisplayValue = Aws.DisplayName
                        End If
                    Case QuestionTypes.FreeNumeric
                        flt = DimensionToAdd.Value
                        tmpBackendValue = flt.ToString
                        tmpDisplayValue = tmpBackendValue
                    ' Text dimensions add an item with empty backend and display values.
                    Case QuestionTypes.Text
                End Select
                If m_bIsFullDescription Then
                    'Get visibility from the Dimension unless it is given
                    ItVisible = DimensionToAdd.Visible
                    Dim tmpUnit As AWindow
                    If Visibility.HasValue Then
                        ItVisible = Visibility.Value
                    ElseIf KeyType = SegmentKeyType.Window Then
                        tmpUnit = TryCast(SegmentKey, AWindow)
                        ' A window dimension is hidden when the unit is a sub-unit, unless the
                        ' caller passed an explicit Visibility.
                        If tmpUnit IsNot Nothing AndAlso tmpUnit.SubUnitType <> SubUnitTypes.NotSpecified Then
                            ItVisible = False
                        End If
                    End If


                    'Send in the Unit on which things are hooked as the SegmentKey
                    AddItem(SectionName, SectionName, Nothing, SegmentKey, KeyType, SegmentIndex, VisualIndicator, PrevPrefixes, tmpItemKeyID, _
                           tmpBackendValue, tmpItemKeyDisplay, tmpDisplayValue, ItVisible, ItemDisplayType.KeyAndValue, Nothing, ItemType.Dimension)
                Else
                    Dim ibSectionName As String = String.Concat(SectionName, " - ", tmpItemKeyID)
                    ' Non-full, non-rules dimensions are always visible. Rules-based ones are
                    ' visible unless Visibility says otherwise.
                    Dim ibVisible As Boolean = True
                    If m_bIsRulesBased Then
                        If iOrder = 0 AndAlso Order.HasValue AndAlso Order.Value > 0 Then
                            iOrder = Order.Value
                        End If
                        If Visibility.HasValue Then
                            ibVisible = Visibility.Value
                        End If
                    End If

                    ' The template order is passed as the section order with no item order. The
                    ' overload below then copies it onto the item for rules-based descriptions.
                    AddItem(ibSectionName, ibSectionName, CInt(iOrder), SegmentKey, KeyType, SegmentIndex, VisualIndicator, _
                            PrevPrefixes, tmpItemKeyID, tmpBackendValue, tmpItemKeyDisplay, tmpDisplayValue, _
                            ibVisible, ItemDisplayType.KeyAndValue, Nothing, ItemType.Dimension)

                End If
            End If
        End Sub

        Public Overloads Sub AddItem(ByVal SectionBackendName As String, ByVal SectionDisplayName As String, _
                                     ByVal SectionOrder As Nullable(Of Integer), _
                                     ByVal SegmentKey As Object, ByVal KeyType As SegmentKeyType, _
                                     ByVal SegKeyIndex As Integer, ByVal VisualIndicator As String, _
                                     ByVal ItemKeyID As String, ByVal ItemValueID As String, _
                                     ByVal ItemKeyDisplay As String, ByVal ItemValueDisplay As String, ByVal ItemVisible As Boolean, _
                                     ByVal KeyValueDisplay As ItemDisplayType, ByVal Order As Nullable(Of Integer), ByVal ItType As ItemType)
            Dim ItmSection As DescriptionSection = GetOrCreateSection(SectionBackendName, SectionDisplayName, SectionOrder)
            ItmSection.AddItem(SegmentKey, KeyType, SegKeyIndex, VisualIndicator, _
                               ItemKeyID, ItemValueID, ItemKeyDisplay, ItemValueDisplay, ItemVisible, Order, _
                               KeyValueDisplay, ItType)

        End Sub

        Public Overloads Sub AddItem(ByVal SectionBackendName As String, ByVal SectionDisplayName As String, _
                                     ByVal SectionOrder As Nullable(Of Integer), _
                                     ByVal SegmentKey As Object, ByVal KeyType As SegmentKeyType, _
                                     ByVal SegKeyIndex As Integer, ByVal VisualIndicator As String, _
                                     ByVal ParentUnits As Stack(Of KeyValuePair(Of AWindow, String)), _
                                     ByVal ItemKeyID As String, ByVal ItemValueID As String, _
                                     ByVal ItemKeyDisplay As String, ByVal ItemValueDisplay As String, _
                                     ByVal ItemVisible As Boolean, ByVal KeyValueDisplay As ItemDisplayType, _
                                     ByVal Order As Nullable(Of Integer), ByVal ItType As ItemType)
            Dim ItmSection As DescriptionSection = GetOrCreateSection(SectionBackendName, SectionDisplayName, SectionOrder)
            ' In rules-based descriptions, an item with no order of its own takes its section's
            ' order.
            If m_bIsRulesBased AndAlso Order Is Nothing AndAlso SectionOrder IsNot Nothing Then
                Order = SectionOrder
            End If
            ItmSection.AddItem(SegmentKey, KeyType, SegKeyIndex, VisualIndicator, ParentUnits, _
                               ItemKeyID, ItemValueID, ItemKeyDisplay, ItemValueDisplay, ItemVisible, Order, _
                               KeyValueDisplay, ItType)
        End Sub

        ''' <summary>
        ''' Items added through this overload are always keyed as SegmentKeyType.Window.
        ''' </summary>
        Public Overloads Sub AddItem(ByVal SectionName As String, ByVal SegmentKey As Object, _
                                     ByVal Item As DescriptionItem, ByVal SectionOrder As Nullable(Of Integer))
            Dim ItmSection As DescriptionSection = GetOrCreateSection(SectionName, SectionName, SectionOrder)
            ItmSection.AddItem(SegmentKey, SegmentKeyType.Window, Item)
        End Sub


#End Region ' Add Description Item

#Region "Various Test Routines"

#Region "(OLD) PKToolSpecialTests"

        Public Function UsesQuestion(ByVal SourceGroup As QuestionGroup, ByVal SourceQuestion As Question, ByRef Order As Integer) As Boolean
            Return UsesItem(SourceGroup.BackendName, SourceQuestion.BackendName, Order)
        End Function

        Public Function UsesDimension(ByVal DimensionGroupName As String, ByVal SourceDimension As Dimension, ByRef Order As Integer) As Boolean
            Return UsesItem(DimensionGroupName, SourceDimension.BackendName, Order)
        End Function


#End Region

#End Region 'Test Routines

#Region " Information Methods "

#Region " UsesItem/Question/Dimension "

        Public Function UsesItem(ByVal SectionName As String, ByVal ItemName As String, ByRef Order As Integer) As Boolean
            ' Rules-based descriptions accept every item and leave Order untouched. Callers
            ' therefore see their initial value, normally 0.
            If IsRulesBased Then Return True

            Dim itemFound As Boolean = False
            Dim includeCommand As String = String.Empty
            ' Only the product section also accepts a record whose Attr3 is the include command
            ' followed by the item name.
            If SectionName = PRODUCT_SECTION_NAME Then
                includeCommand = String.Concat(PRODUCT_SECTION_INCLUDE_COMMAND, ItemName)
            End If

            Dim Q = From AttRecord In Me.m_lstOverallTable _
                    Where (AttRecord.Attr2 = SectionName AndAlso AttRecord.Attr3 = ItemName) _
                        OrElse (includeCommand.Length > 0 AndAlso AttRecord.Attr3 = includeCommand) _
                    Select AttRecord

            For Each Record In Q
                ' Order is filled only while it is 0 or negative. A caller passing a positive
                ' Order gets False even when records match. A failed TryParse resets Order to 0,
                ' so a later record can still supply it. A parsed value of 0 or less is replaced
                ' by the next matching record.
                If Order <= 0 AndAlso Integer.TryParse(Record.AttrValue, Order) Then
                    itemFound = True
                End If
            Next

            Return itemFound
        End Function

#End Region

#End Region

        ''' <summary>
        ''' Adds the static text of an attribute description: each overall table record whose section (Attr2) is
        ''' "Header" gives the section "Header - " and its text (Attr3) with that text as its one item, in the
        ''' order its value gives (as UsesItem reads a record). A rules-based description gets its headers from
        ''' its HEADER rules instead.
        ''' </summary>
        Public Sub AddStaticText()
            If m_bIsRulesBased Then Exit Sub
            For Each Record In (From AttRecord In Me.m_lstOverallTable _
                                Where AttRecord.Attr2 = PARTIAL_DESCRIPTION_STATIC_TEXT_SECTION_PREFIX_TEXT_ONLY _
                                Select AttRecord).ToList()
                Dim order As Integer
                If Integer.TryParse(Record.AttrValue, order) Then
                    Dim sectionName As String = PARTIAL_DESCRIPTION_STATIC_TEXT_SECTION_PREFIX & Record.Attr3
                    GetOrCreateSection(sectionName, sectionName, order).AddStaticTextItem(Record.Attr3, order)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sort will loop through all sections and then all items to set them up in proper order.
        ''' </summary>
        ''' <remarks>This is very important to call prior to running a print operation.</remarks>
        Public Sub Sort()
            Me.m_lstSections.Sort()
            For Each sectionItem As DescriptionSection In Me.m_lstSections
                sectionItem.Sort()
            Next
        End Sub 'Sort()

        Public Sub PrintDescription()
            Dim descText As New System.Text.StringBuilder
            Dim applySectionDelim As Boolean = True
            Dim endsWithPhraseBreak As Boolean = False

            ' Full descriptions ignore LineLimit. So does any limit of 0 or less, such as the
            ' default -1.
            If Me.m_bIsFullDescription OrElse Me.m_iLineLimit <= 0 Then

                For Each ds As DescriptionSection In Me.m_lstSections
                    ' Hidden sections add nothing and leave applySectionDelim as the last visible
                    ' section set it.
                    If ds.Visible Then
                        ' Trimming leaves the delimiter and line feeds as the only separators
                        ' between sections.
                        Dim sectionText As String = ds.PrintSection(Me.m_bShowSectionHeaders, Me.m_bAllEndLines, endsWithPhraseBreak).Trim

                        ' The first visible section never gets a delimiter, because
                        ' applySectionDelim starts True. After that, a delimiter is added only
                        ' when the previous section ended with no line feeds. With 0 line feeds
                        ' and a space delimiter, "A" and "B" print as "A B".
                        Dim sectionDelim As String = Me.GetSectionDelimiter(applySectionDelim, (sectionText.Length > 0))
                        If Len(sectionDelim) > 0 Then
                            descText.Append(sectionDelim)
                        End If
                        If sectionText.Length > 0 Then
                            descText.Append(sectionText)
                        End If
                        Dim lineFeeds As Integer = Me.GetNumberOfLineBreaks(endsWithPhraseBreak)

                        If lineFeeds > 0 Then
                            For i As Integer = 1 To lineFeeds
                                descText.AppendLine()
                            Next
                            applySectionDelim = True
                        Else
                            applySectionDelim = False
                        End If
                    End If
                Next
            Else
                'Loop through each Section until the line limit is reached

                Dim endLoop As Boolean = Me.m_lstSections.Count > 0
                Dim currentIndex As Integer = 0
                Dim ds As DescriptionSection = Nothing
                Dim currentSize As Integer = 0

                While endLoop
                    ds = Me.m_lstSections(currentIndex)
                    If ds.Visible Then
                        Dim sectionText As String = ds.PrintSection(Me.m_bShowSectionHeaders, Me.m_bAllEndLines, endsWithPhraseBreak).Trim

                        Dim sectionDelim As String = String.Empty
                        ' No delimiter comes before the first text written, even when
                        ' applySectionDelim is False.
                        If currentSize > 0 Then
                            sectionDelim = Me.GetSectionDelimiter(applySectionDelim, (sectionText.Length > 0))
                        End If

                        Dim lineFeeds As Integer = Me.GetNumberOfLineBreaks(endsWithPhraseBreak)
                        ' The limit is stretched by the number of line feeds. With limit 40, 30
                        ' characters written, delimiter 1 and section 10, the total is 41 > 40, so
                        ' the loop stops. Later, shorter sections are not tried.
                        If (currentSize + sectionText.Length + sectionDelim.Length) <= (Me.m_iLineLimit + lineFeeds) Then
                            descText.Append(sectionDelim)
                            descText.Append(sectionText)

                            If lineFeeds > 0 Then
                                For i As Integer = 1 To lineFeeds
                                    descText.AppendLine()
                                Next
                                applySectionDelim = True
                            Else
                                applySectionDelim = False
                            End If
                            ' The size is taken from the builder, so it includes the line breaks
                            ' already appended.
                            currentSize = descText.Length
                        Else
                            'We are done processing, end the loop.
                            endLoop = False
                        End If
                    End If

                    currentIndex = currentIndex + 1
                    If currentIndex >= m_lstSections.Count Then
                        endLoop = False
                    End If
                End While
            End If


            m_sText = descText.ToString()
        End Sub

#Region "Debug Stuff"

        Public Sub PrintDebugInfo(ByVal DebugXML As XmlWriter)
            ' Two elements are opened here, and both are closed at the end. The writer stays open
            ' for the caller.
            DebugXML.WriteStartElement(EXTRA_FIELD_PREFIX)
            For Each fld As KeyValuePair(Of String, String) In GetDebugProperties()
                DebugXML.WriteAttributeString(fld.Key, fld.Value)
            Next

            DebugXML.WriteStartElement("Sections")
            DebugXML.WriteAttributeString("Count", Me.m_lstSections.Count.ToString)

            For Each ds As DescriptionSection In Me.m_lstSections
                ds.PrintDebugInfo(DebugXML)
            Next

            DebugXML.WriteEndElement() 'Sections
            DebugXML.WriteEndElement() 'EXTRA_FIELD_PREFIX
        End Sub


        <DebuggerStepThrough()> _
        Private Iterator Function GetDebugProperties() As IEnumerable(Of KeyValuePair(Of String, String))
            Yield New KeyValuePair(Of String, String)("Name", Me.Name)
            Yield New KeyValuePair(Of String, String)("IsFullDescription", Me.IsFullDescription.ToString())
        End Function

        Public Sub TraceDebugInfo()

            For Each fld As KeyValuePair(Of String, String) In GetDebugProperties()
                Debug.Print("{0} = {1}", fld.Key, fld.Value)
            Next

            For Each ds As DescriptionSection In Me.m_lstSections
                ds.TraceDebugInfo()
            Next
        End Sub


        Public Function ToDebugString() As String
            Dim rtnStr As New Text.StringBuilder(String.Format("Name: <{0}>, IsRuleBased: <{1}>", _
                                                               Me.Name, _
                                                               Me.IsRulesBased))

            If Me.IsRulesBased Then
                rtnStr.AppendFormat(", DescriptionTemplateID: <{0}>", Me.DescriptionTemplateID)
            Else
                If Not Me.OverallTable Is Nothing And Me.OverallTable.Count > 0 Then
                    ' The first record's GroupID is reported as the overall table ID.
                    rtnStr.AppendFormat(", OverallTableID: <{0}>", Me.OverallTable.First.GroupID)
                End If
            End If

            rtnStr.AppendFormat(", IsLineItemDescription: <{0}>", Me.IsLineItemDescription)

            Return rtnStr.ToString()
        End Function

#End Region

#Region "Private Routines"

        Private Function LoadAttributeTable(ByVal TableID As Integer, ByVal oDA As PKDataAccess) As List(Of AttributeRecord)
            Dim rtnTable As New List(Of AttributeRecord)

            ' Deleted records are dropped. A table with no records gives an empty list, not
            ' Nothing.
            Dim oRecords = From oItem In oDA.DataAccess.GetAttributeRecords(TableID)
                           Where Not oItem.Deleted
                           Select oItem

            For Each oRecord In oRecords
                rtnTable.Add(New AttributeRecord(oRecord))
            Next

            Return rtnTable
        End Function

        ''' <summary>
        ''' Returns the SectionDelimiter, In the Base code, this is a Global Constant defined in the PKTool project.
        ''' </summary>
        ''' <returns>The SectionDelimeter, or a space when none is set</returns>
        Private Function GetSectionDelimiter(ByVal IsFirstItemOnLine As Boolean, ByVal SectionHasText As Boolean) As String
            ' A True first argument means the previous output ended with line feeds, or nothing
            ' has been written yet, so no separator is needed.
            If IsFirstItemOnLine Then Return ""
            If Not SectionHasText Then Return ""
            ' An empty delimiter setting falls back to a single space.
            If m_sSectionDelimeter.Length > 0 Then Return m_sSectionDelimeter
            Return " "
        End Function

#End Region 'Private Routines
    End Class 'Description

End Class
