' Nested classes build the text of a description. A DescriptionSegment holds DescriptionItem
' entries, orders them by their Order number and prints them as one delimited string. Each
' DescriptionItem renders its key and value text with optional prefixes, suffixes, rounding and
' fraction conversion. The Add methods append to the list, so Sort must run before PrintSegment
' whenever an item was inserted out of order, because printing walks the list as stored.
' DescriptionSource gathers the windows, windowsets, mulls and wrappings a description is drawn
' from, and two param classes bundle the current context for custom conditions and actions.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.Xml
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region "Classes"

#Region "Description Segment and Items Classes"

    Partial Public Class DescriptionSegment

#Region "Variables"

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Builds the segment label from a type-specific prefix plus an index string, where
        ''' VisualIndicator takes precedence over Index. An Index of zero or less with no indicator
        ''' adds nothing. Example: a Glass segment with VisualIndicator "B" and Index 2 gets the
        ''' glass prefix followed by " B"; with Nothing and 2 it gets the prefix plus " 2"; with
        ''' Nothing and 0 it gets just the prefix. Text segments get no label at all.
        ''' </summary>
        Public Sub New(ByVal SegmentKey As Object, ByVal Index As Integer, ByVal VisualIndicator As String, ByVal KeyType As SegmentKeyType)
            m_oKey = SegmentKey
            m_eKeyType = KeyType

            Dim sIndexString As String = ""
            If VisualIndicator IsNot Nothing AndAlso VisualIndicator.Length > 0 Then
                sIndexString = " " + VisualIndicator
            Else
                If Index > 0 Then
                    sIndexString = " " + Index.ToString
                End If
            End If

            Select Case m_eKeyType
                Case SegmentKeyType.Glass
                    m_sSegmentPrefix = SEGMENT_PREFIX_GLASS & sIndexString
                Case SegmentKeyType.Windowset
                    m_sSegmentPrefix = SEGMENT_PREFIX_WINDOWSET & sIndexString
                Case SegmentKeyType.Wrapping
                    m_sSegmentPrefix = SEGMENT_PREFIX_WRAPPING & sIndexString
                Case SegmentKeyType.Mull
                    m_sSegmentPrefix = "Mull" & sIndexString
                Case SegmentKeyType.Text
                    m_sSegmentPrefix = String.Empty
                Case Else
                    m_sSegmentPrefix = SEGMENT_PREFIX_DEFAULT & sIndexString
            End Select

            ' Each segment starts with an empty item list and starts out visible.
            m_lstItems = New DescriptionItemList

            ' The index is stored even when VisualIndicator supplied the visible label.
            m_iUnitIndex = Index

            ' Comma between items; PrintSegment follows it with either a space or a line break.
            m_sItemDelimeter = ","

            m_bVisible = True
        End Sub

        ''' <summary>
        ''' Variant for units nested inside other units. The segment's own label is computed as in
        ''' the other constructor, except that a non-generic subunit key uses its SubUnitName. That
        ''' label is then placed after a chain of labels taken from ParentUnits. Any key type other
        ''' than the four listed, Text included, goes to the else branch here.
        ''' </summary>
        Public Sub New(ByVal SegmentKey As Object, ByVal Index As Integer, ByVal VisualIndicator As String, ByVal KeyType As SegmentKeyType, ByVal ParentUnits As Stack(Of KeyValuePair(Of AWindow, String)))
            Me.New()
            m_oKey = SegmentKey
            m_eKeyType = KeyType
            m_iUnitIndex = Index
            ' m_sSegmentPrefix collects the parent chain, while the segment's own label is kept
            ' apart in sSegmentPrefix and joined on at the end.
            m_sSegmentPrefix = String.Empty
            Dim sSegmentPrefix As String = String.Empty

            Dim sIndexString As String = ""
            If VisualIndicator IsNot Nothing AndAlso VisualIndicator.Length > 0 Then
                sIndexString = " " + VisualIndicator
            Else
                If Index > 0 Then
                    sIndexString = " " + Index.ToString
                End If
            End If

            Select Case m_eKeyType
                Case SegmentKeyType.Glass
                    sSegmentPrefix = SEGMENT_PREFIX_GLASS & sIndexString
                Case SegmentKeyType.Windowset
                    sSegmentPrefix = SEGMENT_PREFIX_WINDOWSET & sIndexString
                Case SegmentKeyType.Wrapping
                    sSegmentPrefix = SEGMENT_PREFIX_WRAPPING & sIndexString
                Case SegmentKeyType.Mull
                    sSegmentPrefix = "Mull" & sIndexString
                Case Else
                    ' A window key whose subunit type is not Generic is labelled by its subunit
                    ' name with no index string. Every other key, including one that is not a
                    ' window at all, gets the default prefix and index string.
                    Dim oWindow As AWindow = TryCast(SegmentKey, AWindow)
                    If oWindow IsNot Nothing AndAlso oWindow.SubUnitType <> SubUnitTypes.Generic Then
                        ' segment key is a subunit
                        sSegmentPrefix = oWindow.SubUnitName
                    Else
                        sSegmentPrefix = SEGMENT_PREFIX_DEFAULT & sIndexString
                    End If
            End Select

            If ParentUnits IsNot Nothing Then
                ' Stack enumeration runs from the most recently pushed entry to the oldest, and
                ' each label is prepended, so the oldest parent ends up leftmost. Example: after
                ' pushing generic units with values "1" and then "2", the first pass gives "Unit
                ' 2" and the second gives "Unit 1 Unit 2".
                For Each oParent As KeyValuePair(Of AWindow, String) In ParentUnits 'each parent unit
                    ' Add the segment prefix from the parent unit's subunit type
                    Dim eSubUnitType As SubUnitTypes = oParent.Key.SubUnitType
                    ' A generic parent is labelled "Unit" plus the string stored with it in the
                    ' stack; a real subunit is named by its SubUnitName instead.
                    Dim sParentUnitPrefix As String = "Unit " & oParent.Value.ToString
                    If eSubUnitType <> SubUnitTypes.Generic Then
                        sParentUnitPrefix = oParent.Key.SubUnitName
                    End If

                    If m_sSegmentPrefix <> String.Empty Then
                        ' add to the left
                        m_sSegmentPrefix = sParentUnitPrefix & Space(1) & m_sSegmentPrefix
                    Else
                        m_sSegmentPrefix = sParentUnitPrefix
                    End If
                Next

            End If

            ' The separating space is added only when parents contributed a label, so a segment
            ' with no parents gets just its own label. Example: "Unit 1 Unit 2" plus a glass label
            ' numbered 3 becomes "Unit 1 Unit 2 " followed by that glass label.
            If (m_sSegmentPrefix.Length > 0) Then
                m_sSegmentPrefix = m_sSegmentPrefix & " "
            End If

            m_sSegmentPrefix = m_sSegmentPrefix & sSegmentPrefix

        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Adds a keyed item unless the list already reports an entry for KeyID. A duplicate call
        ''' is ignored and leaves the existing item unchanged. With no Order given, the number comes
        ''' from the current count: the third item added to a list of two gets 3 times
        ''' ORDER_INCREMENT. Explicit orders are not checked against existing ones.
        ''' </summary>
        Public Sub AddItem(ByVal KeyID As String, ByVal ValueID As String, ByVal KeyDisplay As String, ByVal ValueDisplay As String, ByVal Visible As Boolean, ByVal Order As Integer?, ByVal ItemDisplay As ItemDisplayType, ByVal ItType As ItemType)
            If Not m_lstItems.Contains(KeyID) Then
                If Not Order.HasValue Then
                    ' Order is passed by value, so filling it in here does not change the caller's
                    ' variable.
                    Order = (m_lstItems.Count + 1) * ORDER_INCREMENT
                End If
                m_lstItems.Add(New DescriptionItem(KeyID, ValueID, KeyDisplay, ValueDisplay, Visible, Order.Value, ItemDisplay, ItType))
            End If
        End Sub

        ''' <summary>
        ''' Adds a static text item to the Description's segment items list.
        ''' </summary>
        ''' <param name="Text">The text of the static string to add.</param>
        Public Sub AddStaticText(ByVal Text As String, ByVal Order As Integer?)
            ' The text serves as its own key, value ID and display value. It gets an empty key
            ' display, is always visible, is shown value-only and is typed as Text. Adding the
            ' same text twice keeps only the first.
            If Not m_lstItems.Contains(Text) Then
                Dim iOrder As Integer
                If Order.HasValue Then
                    iOrder = Order.Value
                Else
                    iOrder = (m_lstItems.Count + 1) * ORDER_INCREMENT
                End If
                m_lstItems.Add(New DescriptionItem(Text, Text, String.Empty, Text, True, iOrder, ItemDisplayType.ValueOnly, ItemType.Text))
            End If
        End Sub

        ''' <summary>
        ''' Adds static text into the Description's segment item list. The location of the added text 
        ''' is based on the specified "previous" item's order number. The added text is placed immediately 
        ''' after the locaction of the passed in PrevItem.
        ''' </summary>
        ''' <param name="Text">The static text to insert.</param>
        ''' <param name="PrevItem">The key of the segment item which will preceed Text.</param>
        Public Sub AddStaticText(ByVal Text As String, ByVal PrevItem As String)
            ' Nothing is added if the text is already present or if PrevItem is not in the list.
            ' The new item takes PrevItem's order plus ORDER_INSERT_OFFSET but is appended at the
            ' end of the list. It therefore appears right after PrevItem only once Sort has run.
            If Not m_lstItems.Contains(Text) AndAlso m_lstItems.Contains(PrevItem) Then
                Dim oPrevItem As DescriptionItem = m_lstItems(PrevItem)
                m_lstItems.Add(New DescriptionItem(Text, Text, String.Empty, Text, True, oPrevItem.Order + ORDER_INSERT_OFFSET, ItemDisplayType.ValueOnly, ItemType.Text))
            End If
        End Sub

        ''' <summary>
        ''' Joins the visible items in list order, with the item delimiter between consecutive ones.
        ''' The delimiter is followed by a line break when the previous printed item ended a line,
        ''' otherwise by a space. On return, LastItemEndsLine tells the caller whether the last
        ''' visible item ended a line. Example: visible items "A" (with EndOfLine) and "B" print as
        ''' "A," then a new line then "B". With no visible items the result is empty and the flag
        ''' stays False.
        ''' </summary>
        Public Function PrintSegment(ByVal AllEndLines As Boolean, ByRef LastItemEndsLine As Boolean) As String
            'Returns string, if EndOfLine = break after printing the value
            Dim sSegmentDescription As New StringBuilder
            Dim sItemPrinted As String

            ' The flag is reset first so it always reflects the last item actually printed; hidden
            ' items never affect the break before the next visible one.
            LastItemEndsLine = False
            For Each oItem As DescriptionItem In m_lstItems
                If oItem.Visible Then
                    'Print Item
                    sItemPrinted = oItem.PrintItem

                    ' The length check stands for "something was already printed". A first visible
                    ' item that prints as an empty string therefore puts no delimiter before the
                    ' next item.
                    If sSegmentDescription.Length > 0 Then
                        'Not the first item, start on a new line if last item ended with a line break,
                        'else place a space after the comma
                        sSegmentDescription.Append(m_sItemDelimeter)
                        ' The delimiter is written before the break, so the comma ends the broken
                        ' line rather than starting the next one.
                        If LastItemEndsLine Then
                            sSegmentDescription.AppendLine()
                        Else
                            sSegmentDescription.Append(Space(1))
                        End If
                    End If

                    sSegmentDescription.Append(sItemPrinted)

                    ' AllEndLines forces a break after every item, whatever that item's own
                    ' EndOfLine setting is.
                    LastItemEndsLine = (AllEndLines OrElse oItem.EndOfLine)
                End If
            Next

            Return sSegmentDescription.ToString
        End Function

        ''' <summary>
        ''' Must be called after out-of-order insertions such as AddStaticText with PrevItem,
        ''' because PrintSegment and the debug output walk the list as stored. Items define their
        ''' ranking by Order through CompareTo.
        ''' </summary>
        Public Sub Sort()
            m_lstItems.Sort()
        End Sub

#End Region

#Region "Debugging"

        ''' <summary>
        ''' Iterator, so the values are read afresh each time a caller enumerates it. Both debug
        ''' methods share it, so they report the same fields.
        ''' </summary>
        Private Iterator Function GetDebugProperties() As IEnumerable(Of KeyValuePair(Of String, String))
            Yield New KeyValuePair(Of String, String)("KeyType", m_eKeyType.ToString())
            Yield New KeyValuePair(Of String, String)("UnitIndex", m_iUnitIndex.ToString())
            Yield New KeyValuePair(Of String, String)("SegmentPrefix", m_sSegmentPrefix)
            Yield New KeyValuePair(Of String, String)("Visible", m_bVisible.ToString())
        End Function

        ''' <summary>
        ''' Writes a Segment element carrying the segment's properties as attributes, then a nested
        ''' Items element with a Count attribute and one child per item. The attributes must be
        ''' written before Items is opened, since XmlWriter accepts attributes only directly after a
        ''' start element. The two end calls must balance the two start calls.
        ''' </summary>
        Public Sub PrintDebugInfo(ByVal DebugXML As XmlWriter)
            DebugXML.WriteStartElement("Segment")
            For Each oProp As KeyValuePair(Of String, String) In GetDebugProperties()
                DebugXML.WriteAttributeString(oProp.Key, oProp.Value)
            Next
            DebugXML.WriteStartElement("Items")
            DebugXML.WriteAttributeString("Count", m_lstItems.Count.ToString)
            For Each oItem As DescriptionItem In m_lstItems
                oItem.PrintDebugInfo(DebugXML)
            Next
            DebugXML.WriteEndElement() 'end items
            DebugXML.WriteEndElement() 'end segment
        End Sub

        Public Sub TraceDebugInfo()
            For Each oProp As KeyValuePair(Of String, String) In GetDebugProperties()
            Next
            For Each oItem As DescriptionItem In m_lstItems
                oItem.TraceDebugInfo()
            Next
        End Sub

#End Region

    End Class

    Partial Public Class DescriptionItem
        Implements IComparable(Of DescriptionItem)

#Region " VARIABLE "

        Private m_sKeyID As String
        Private m_sValueID As String
        Private m_sKeyDisplay As String
        Private m_sValueDisplay As String
        ''' <summary>
        ''' Sort key within a segment; CompareTo ranks lower values first.
        ''' </summary>
        Private m_iOrder As Integer
        Private m_eIDType As ItemType
        Private m_bVisible As Boolean
        ''' <summary>
        ''' Text placed between key and value when DisplayType is KeyAndValue.
        ''' </summary>
        Private m_sDelimeter As String
        ''' <summary>
        ''' Read by PrintSegment to decide whether the next item starts on a new line.
        ''' </summary>
        Private m_bEndOfLine As Boolean
        ''' <summary>
        ''' Selects which of key and value PrintItem writes.
        ''' </summary>
        Private m_eDisplayType As ItemDisplayType
        Private m_bShowBlankValue As Boolean

        ''' <summary>
        ''' Optional wrappers that PrintItem places around the whole item, the key part and the
        ''' value part; all default to empty.
        ''' </summary>
        Private m_sItemPrefix As String
        Private m_sItemSuffix As String
        Private m_sKeyPrefix As String
        Private m_sKeySuffix As String
        Private m_sValuePrefix As String
        Private m_sValueSuffix As String

        ''' <summary>
        ''' Controls read by FormatValueForDisplay: decimal versus fraction output, and whether
        ''' numeric values are first rounded and to what tolerance.
        ''' </summary>
        Private m_bReportAsDecimal As Boolean
        Private m_bRoundValues As Boolean
        Private m_fRoundingTolerance As Single

#End Region

#Region " PROPERTIES "

        Public Property KeyID() As String
            Get
                Return m_sKeyID
            End Get
            Set(ByVal value As String)
                m_sKeyID = value
            End Set
        End Property

        Public Property ValueID() As String
            Get
                Return m_sValueID
            End Get
            Set(ByVal value As String)
                m_sValueID = value
            End Set
        End Property

        Public Property KeyDisplay() As String
            Get
                Return m_sKeyDisplay
            End Get
            Set(ByVal value As String)
                m_sKeyDisplay = value
            End Set
        End Property

        Public Property ValueDisplay() As String
            Get
                Return m_sValueDisplay
            End Get
            Set(ByVal value As String)
                m_sValueDisplay = value
            End Set
        End Property

        Public Property Order() As Integer
            Get
                Return m_iOrder
            End Get
            Set(ByVal value As Integer)
                m_iOrder = value
            End Set
        End Property

        Public Property IDType() As ItemType
            Get
                Return m_eIDType
            End Get
            Set(ByVal value As ItemType)
                m_eIDType = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return m_bVisible
            End Get
            Set(ByVal value As Boolean)
                m_bVisible = value
            End Set
        End Property

        Public Property Delimeter() As String
            Get
                Return m_sDelimeter
            End Get
            Set(ByVal value As String)
                m_sDelimeter = value
            End Set
        End Property

        Public Property EndOfLine() As Boolean
            Get
                Return m_bEndOfLine
            End Get
            Set(ByVal value As Boolean)
                m_bEndOfLine = value
            End Set
        End Property

        Public Property DisplayType() As ItemDisplayType
            Get
                Return m_eDisplayType
            End Get
            Set(ByVal value As ItemDisplayType)
                m_eDisplayType = value
            End Set
        End Property

        Public Property ShowBlankValue() As Boolean
            Get
                Return m_bShowBlankValue
            End Get
            Set(ByVal value As Boolean)
                m_bShowBlankValue = value
            End Set
        End Property

        Public Property ItemPrefix() As String
            Get
                Return m_sItemPrefix
            End Get
            Set(ByVal value As String)
                m_sItemPrefix = value
            End Set
        End Property

        Public Property ItemSuffix() As String
            Get
                Return m_sItemSuffix
            End Get
            Set(ByVal value As String)
                m_sItemSuffix = value
            End Set
        End Property

        Public Property KeyPrefix() As String
            Get
                Return m_sKeyPrefix
            End Get
            Set(ByVal value As String)
                m_sKeyPrefix = value
            End Set
        End Property

        Public Property KeySuffix() As String
            Get
                Return m_sKeySuffix
            End Get
            Set(ByVal value As String)
                m_sKeySuffix = value
            End Set
        End Property

        Public Property ValuePrefix() As String
            Get
                Return m_sValuePrefix
            End Get
            Set(ByVal value As String)
                m_sValuePrefix = value
            End Set
        End Property

        Public Property ValueSuffix() As String
            Get
                Return m_sValueSuffix
            End Get
            Set(ByVal value As String)
                m_sValueSuffix = value
            End Set
        End Property

        Public Property ReportAsDecimal() As Boolean
            Get
                Return m_bReportAsDecimal
            End Get
            Set(ByVal value As Boolean)
                m_bReportAsDecimal = value
            End Set
        End Property

        Public Property RoundValues() As Boolean
            Get
                Return m_bRoundValues
            End Get
            Set(ByVal value As Boolean)
                m_bRoundValues = value
            End Set
        End Property

        Public Property RoundingTolerance() As Single
            Get
                Return m_fRoundingTolerance
            End Get
            Set(ByVal value As Single)
                m_fRoundingTolerance = value
            End Set
        End Property

#End Region

#Region " CONSTRUCTOR "
        ''' <summary>
        ''' Default item: empty texts, order 1, a visible Question item shown as key and value with
        ''' the standard key/value delimiter, unrounded decimal output and no prefixes or suffixes.
        ''' </summary>
        Public Sub New()
            m_sKeyID = String.Empty
            m_sValueID = String.Empty
            m_sKeyDisplay = String.Empty
            m_sValueDisplay = String.Empty
            m_iOrder = 1
            m_eIDType = ItemType.Question
            m_bVisible = True
            m_sDelimeter = KEY_VALUE_DELIMITER
            m_bEndOfLine = False
            m_eDisplayType = ItemDisplayType.KeyAndValue
            m_bShowBlankValue = True

            m_sItemPrefix = String.Empty
            m_sItemSuffix = String.Empty
            m_sKeyPrefix = String.Empty
            m_sKeySuffix = String.Empty
            m_sValuePrefix = String.Empty
            m_sValueSuffix = String.Empty

            m_bReportAsDecimal = True
            m_bRoundValues = False
            m_fRoundingTolerance = ROUNDING_TOLERANCE_DEFAULT
        End Sub

        ''' <summary>
        ''' Same defaults as the parameterless constructor, with the texts and visibility supplied;
        ''' order stays 1.
        ''' </summary>
        Public Sub New(ByVal NewKeyID As String, ByVal NewValueID As String, ByVal NewKeyDisplay As String, ByVal NewValueDisplay As String, _
                       ByVal NewVisible As Boolean)
            m_sKeyID = NewKeyID
            m_sValueID = NewValueID
            m_sKeyDisplay = NewKeyDisplay
            m_sValueDisplay = NewValueDisplay
            m_iOrder = 1
            m_eIDType = ItemType.Question
            m_bVisible = NewVisible
            m_sDelimeter = KEY_VALUE_DELIMITER
            m_bEndOfLine = False
            m_eDisplayType = ItemDisplayType.KeyAndValue
            m_bShowBlankValue = True

            m_sItemPrefix = String.Empty
            m_sItemSuffix = String.Empty
            m_sKeyPrefix = String.Empty
            m_sKeySuffix = String.Empty
            m_sValuePrefix = String.Empty
            m_sValueSuffix = String.Empty

            m_bReportAsDecimal = True
            m_bRoundValues = False
            m_fRoundingTolerance = ROUNDING_TOLERANCE_DEFAULT
        End Sub

        ''' <summary>
        ''' As above, but with an explicit order.
        ''' </summary>
        Public Sub New(ByVal NewKeyID As String, ByVal NewValueID As String, ByVal NewKeyDisplay As String, ByVal NewValueDisplay As String, _
                       ByVal NewVisible As Boolean, ByVal Order As Integer)
            m_sKeyID = NewKeyID
            m_sValueID = NewValueID
            m_sKeyDisplay = NewKeyDisplay
            m_sValueDisplay = NewValueDisplay
            m_iOrder = Order
            m_eIDType = ItemType.Question
            m_bVisible = NewVisible
            m_sDelimeter = KEY_VALUE_DELIMITER
            m_bEndOfLine = False
            m_eDisplayType = ItemDisplayType.KeyAndValue
            m_bShowBlankValue = True

            m_sItemPrefix = String.Empty
            m_sItemSuffix = String.Empty
            m_sKeyPrefix = String.Empty
            m_sKeySuffix = String.Empty
            m_sValuePrefix = String.Empty
            m_sValueSuffix = String.Empty

            m_bReportAsDecimal = True
            m_bRoundValues = False
            m_fRoundingTolerance = ROUNDING_TOLERANCE_DEFAULT
        End Sub

        ''' <summary>
        ''' Full form used by the segment's Add methods, which also sets the display type and item
        ''' type. The remaining fields take the same defaults as in the other constructors.
        ''' </summary>
        Public Sub New(ByVal NewKeyID As String, ByVal NewValueID As String, ByVal NewKeyDisplay As String, ByVal NewValueDisplay As String, _
                       ByVal NewVisible As Boolean, ByVal Order As Integer, _
                       ByVal ItemDisplay As ItemDisplayType, ByVal ItType As ItemType)
            m_sKeyID = NewKeyID
            m_sValueID = NewValueID
            m_sKeyDisplay = NewKeyDisplay
            m_sValueDisplay = NewValueDisplay
            m_bVisible = NewVisible
            m_iOrder = Order
            m_eDisplayType = ItemDisplay
            m_eIDType = ItType
            m_sDelimeter = KEY_VALUE_DELIMITER
            m_bEndOfLine = False
            m_bShowBlankValue = True

            m_sItemPrefix = String.Empty
            m_sItemSuffix = String.Empty
            m_sKeyPrefix = String.Empty
            m_sKeySuffix = String.Empty
            m_sValuePrefix = String.Empty
            m_sValueSuffix = String.Empty

            m_bReportAsDecimal = True
            m_bRoundValues = False
            m_fRoundingTolerance = ROUNDING_TOLERANCE_DEFAULT
        End Sub

#End Region

#Region " PUBLIC METHODS "

        ''' <summary>
        ''' Builds the printed text as the item prefix, then the parts chosen by DisplayType, then
        ''' the item suffix. Example: KeyDisplay "Width" and ValueDisplay "36" with empty wrappers
        ''' give "Width", the delimiter and "36" under KeyAndValue, and just "36" under ValueOnly. A
        ''' DisplayType outside the three handled cases prints only the item prefix and suffix.
        ''' </summary>
        Public Function PrintItem() As String
            Dim sPrintItem As New StringBuilder

            sPrintItem.Append(m_sItemPrefix)

            Select Case m_eDisplayType
                Case ItemDisplayType.KeyAndValue
                    '(Key + ":" + Value)
                    sPrintItem.Append(m_sKeyPrefix)
                    sPrintItem.Append(m_sKeyDisplay)
                    sPrintItem.Append(m_sKeySuffix)
                    sPrintItem.Append(m_sDelimeter)
                    sPrintItem.Append(m_sValuePrefix)
                    ' The value passes through FormatValueForDisplay, so numeric values may be
                    ' rounded or shown as fractions, while the key is printed exactly as stored.
                    sPrintItem.Append(FormatValueForDisplay)
                    sPrintItem.Append(m_sValueSuffix)
                Case ItemDisplayType.KeyOnly
                    '(Key)
                    sPrintItem.Append(m_sKeyPrefix)
                    sPrintItem.Append(m_sKeyDisplay)
                    sPrintItem.Append(m_sKeySuffix)
                Case ItemDisplayType.ValueOnly
                    '(Value)
                    sPrintItem.Append(m_sValuePrefix)
                    sPrintItem.Append(FormatValueForDisplay)
                    sPrintItem.Append(m_sValueSuffix)
            End Select

            sPrintItem.Append(m_sItemSuffix)

            Return sPrintItem.ToString
        End Function

#End Region

#Region "Debugging"

        ''' <summary>
        ''' Yields the identity, display, order and visibility fields; the formatting and wrapper
        ''' fields are not part of the debug output.
        ''' </summary>
        Private Iterator Function GetDebugProperties() As IEnumerable(Of KeyValuePair(Of String, String))
            Yield New KeyValuePair(Of String, String)("KeyID", m_sKeyID)
            Yield New KeyValuePair(Of String, String)("ValueID", m_sValueID)
            Yield New KeyValuePair(Of String, String)("KeyDisplay", m_sKeyDisplay)
            Yield New KeyValuePair(Of String, String)("ValueDisplay", m_sValueDisplay)
            Yield New KeyValuePair(Of String, String)("Order", m_iOrder.ToString())
            Yield New KeyValuePair(Of String, String)("Visible", m_bVisible.ToString())
        End Function

        ''' <summary>
        ''' Writes one Item element whose attributes are the debug properties; the segment calls
        ''' this inside its Items element.
        ''' </summary>
        Public Sub PrintDebugInfo(ByVal DebugXML As XmlWriter)
            DebugXML.WriteStartElement("Item")
            For Each oProp As KeyValuePair(Of String, String) In GetDebugProperties()
                DebugXML.WriteAttributeString(oProp.Key, oProp.Value)
            Next
            DebugXML.WriteEndElement() 'end item
        End Sub

        Public Sub TraceDebugInfo()
            For Each oProp As KeyValuePair(Of String, String) In GetDebugProperties()
            Next
        End Sub

#End Region

#Region "IComparable Implementation"

        ''' <summary>
        ''' Ranks items by ascending Order and returns -1 when this item comes first. Equal orders
        ''' compare as 0, so how tied items end up depends on the sort that uses this. other must
        ''' not be Nothing, because its Order is read without a check.
        ''' </summary>
        Public Function CompareTo(ByVal other As DescriptionItem) As Integer Implements System.IComparable(Of DescriptionItem).CompareTo
            If other.Order > m_iOrder Then
                Return -1
            ElseIf other.Order < m_iOrder Then
                Return 1
            Else
                Return 0
            End If
        End Function

#End Region

#Region "Misc Private Methods"

        ''' <summary>
        ''' Handles formating and rounding of value when report value is a decimal.
        ''' </summary>
        ''' <returns>The resulting display value of the item.</returns>
        Private Function FormatValueForDisplay() As String
            ' Only text that parses as a Single is reformatted; anything else is returned exactly
            ' as stored. Single.TryParse here follows the current culture's number format.
            Dim f As Single = 0.0
            Dim sReportAs As String = m_sValueDisplay
            ' If parsing succeeds but rounding is off and ReportAsDecimal is True, the original
            ' text is kept, so "36.50" stays "36.50".
            If Single.TryParse(m_sValueDisplay, f) Then
                ' With rounding on, the output comes from the rounded number's ToString rather
                ' than the original text, so formatting such as trailing zeros can change.
                If m_bRoundValues Then
                    f = SharedLibrary.MathHelpers.Round(f, m_fRoundingTolerance, GeneralMath.RoundDirection.Nearest)
                    sReportAs = f.ToString
                End If
                ' Fraction output replaces the decimal text and starts from the rounded value when
                ' rounding ran. The conversion uses ROUNDING_TOLERANCE_DEFAULT, not the item's
                ' RoundingTolerance.
                If Not m_bReportAsDecimal Then
                    sReportAs = GeneralMath.ConvertDecimalToFraction(f, ROUNDING_TOLERANCE_DEFAULT, GeneralMath.RoundDirection.Nearest)
                End If
            End If
            Return sReportAs
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds params for the Description Source.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DescriptionSource

#Region "Variables"
        ''' <summary>
        ''' Kind of object this source was built from; the constructors set it, and it can be
        ''' changed later.
        ''' </summary>
        Private m_eSourceType As DescriptionSourceType
        Private m_oSource As Object
        Private m_lstWindows As WindowList
        Private m_lstWindowsets As WindowSetList
        Private m_lstMulls As MullList
        Private m_lstWrappings As WrappingList

        ''' <summary>
        ''' Starts empty; no constructor here adds to it.
        ''' </summary>
        Private m_lstGeneratedDescriptions As List(Of Description)
        ''' <summary>
        ''' True unless the Common constructor finds a windowset window that is missing from the
        ''' window list.
        ''' </summary>
        Private m_bContainsFullWindowsets As Boolean

        Private m_oOriginalSource As Object 'Only set when exploding/breaking down description sources
#End Region

#Region "Properties"
        Public Property SourceType() As DescriptionSourceType
            Get
                Return m_eSourceType
            End Get
            Set(ByVal value As DescriptionSourceType)
                m_eSourceType = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only; only the constructors assign it.
        ''' </summary>
        Public ReadOnly Property Source() As Object
            Get
                Return m_oSource
            End Get
        End Property

        ''' <summary>
        ''' Windows in the description source.
        ''' </summary>
        ''' <value> The windows contained within the Description Source.</value>
        ''' <returns>The windows contained within the Description Source.</returns>
        Public ReadOnly Property Windows() As WindowList
            Get
                Return m_lstWindows
            End Get
        End Property

        ''' <summary>
        ''' Windowsets in the description source.
        ''' </summary>
        ''' <value> The windowsets contained within the Description Source.</value>
        ''' <returns>The windowsets contained within the Description Source.</returns>
        Public ReadOnly Property Windowsets() As WindowSetList
            Get
                Return m_lstWindowsets
            End Get
        End Property

        ''' <summary>
        ''' Mulls in the description source.
        ''' </summary>
        ''' <value> The mulls contained within the Description Source.</value>
        ''' <returns> The mulls contained within the Description Source.</returns>
        Public ReadOnly Property Mulls() As MullList
            Get
                Return m_lstMulls
            End Get
        End Property

        ''' <summary>
        ''' Wrappings in the description source.
        ''' </summary>
        ''' <value>The wrappings contained within the Description Source.</value>
        ''' <returns>The wrappings contained within the Description Source.</returns>
        Public ReadOnly Property Wrappings() As WrappingList
            Get
                Return m_lstWrappings
            End Get
        End Property

        Public ReadOnly Property GeneratedDescriptions() As List(Of Description)
            Get
                Return m_lstGeneratedDescriptions
            End Get
        End Property

        Public ReadOnly Property ContainsFullWindowsets() As Boolean
            Get
                Return m_bContainsFullWindowsets
            End Get
        End Property

        ''' <summary>
        ''' Settable; every constructor here leaves it Nothing.
        ''' </summary>
        Public Property OriginalSource() As Object
            Get
                Return m_oOriginalSource
            End Get
            Set(ByVal value As Object)
                m_oOriginalSource = value
            End Set
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Empty source of type Other with new empty lists. ContainsFullWindowsets starts True, and
        ''' the window group constructor keeps that value.
        ''' </summary>
        Public Sub New()
            m_eSourceType = DescriptionSourceType.Other
            m_oSource = Nothing
            m_lstWindows = New WindowList
            m_lstWindowsets = New WindowSetList
            m_lstMulls = New MullList
            m_lstWrappings = New WrappingList
            m_lstGeneratedDescriptions = New List(Of Description)
            m_bContainsFullWindowsets = True
            m_oOriginalSource = Nothing
        End Sub

        ''' <summary>
        ''' Takes the windows and windowsets from the common object and derives the wrappings, mulls
        ''' and windowset flag from it.
        ''' </summary>
        Public Sub New(ByVal SourceCommon As MIREVELCommon)
            m_eSourceType = DescriptionSourceType.Common
            m_oSource = SourceCommon
            m_lstWindows = SourceCommon.Windows
            m_lstWindowsets = SourceCommon.WindowSets
            m_lstWrappings = New WrappingList
            ' The wrapping list holds at most one entry, the parent wrapping of the first window,
            ' and stays empty when there are no windows.
            If SourceCommon.Windows.Count > 0 Then
                m_lstWrappings.Add(SourceCommon.Windows(0).ParentWrapping)
            End If
            m_lstMulls = NonCS_Description.GetMullsForCommon(SourceCommon)
            m_lstGeneratedDescriptions = New List(Of Description)
            m_bContainsFullWindowsets = True
            ' ContainsFullWindowsets becomes False as soon as any window of any windowset is
            ' absent from the window list. Example: a windowset of W1 and W2 with only W1 listed
            ' gives False. Exit For leaves only the inner loop; the outer loop continues but
            ' nothing sets the flag back to True.
            For Each oWindowset As AWindowset In m_lstWindowsets
                For Each oWindow As AWindow In oWindowset.Windows
                    If Not m_lstWindows.Contains(oWindow) Then
                        m_bContainsFullWindowsets = False
                        Exit For
                    End If
                Next
            Next
            m_oOriginalSource = Nothing
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor so the generated list, the wrapping list and the
        ''' flags are initialised first. It then overrides the type, source, windows, windowsets and
        ''' mulls from the group. No windowset check runs here, so ContainsFullWindowsets stays
        ''' True.
        ''' </summary>
        Public Sub New(ByVal sourceWindowGroup As AWindowGroup)
            Me.New()
            m_eSourceType = DescriptionSourceType.Windowgroup
            m_oSource = sourceWindowGroup

            m_lstWindows = sourceWindowGroup.GetAllWindows
            m_lstWindowsets = sourceWindowGroup.WindowSets
            ' Fills the wrapping list created by the chained constructor with each mull window
            ' group's WrappingDLL, in group order.
            For Each oMullWindowGroup As AMullWindowGroup In sourceWindowGroup.mullWindowGroups
                m_lstWrappings.Add(oMullWindowGroup.WrappingDLL)
            Next
            m_lstMulls = sourceWindowGroup.mulls

        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Holds params for use with customdescriptionconditions.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CustomDescriptionConditionParam

#Region "Variables"
        ''' <summary>
        ''' Description context in which a custom condition is evaluated: the description, its
        ''' source, the segment and the section.
        ''' </summary>
        Private m_oCurrentDescription As Description
        Private m_oCurrentDescriptionSource As DescriptionSource
        Private m_oCurrentDescriptionSegment As DescriptionSegment
        Private m_oCurrentDescriptionSection As DescriptionSection

        ''' <summary>
        ''' Objects being described. Only the full constructor sets them; they are Nothing
        ''' otherwise.
        ''' </summary>
        Private m_oWindow As AWindow
        Private m_oWrapping As MIREVELWrapping
        Private m_oWindowset As AWindowset
        Private m_oWindowGroup As AWindowGroup
#End Region

#Region "Properties"
        Public ReadOnly Property CurrentDescription() As Description
            Get
                Return m_oCurrentDescription
            End Get
        End Property
        Public ReadOnly Property CurrentDescriptionSource() As DescriptionSource
            Get
                Return m_oCurrentDescriptionSource
            End Get
        End Property
        Public ReadOnly Property CurrentDescriptionSegment() As DescriptionSegment
            Get
                Return m_oCurrentDescriptionSegment
            End Get
        End Property
        Public ReadOnly Property CurrentDescriptionSection() As DescriptionSection
            Get
                Return m_oCurrentDescriptionSection
            End Get
        End Property

        ''' <summary>
        ''' The window selected.
        ''' </summary>
        ''' <value>AWindow object</value>
        ''' <returns>AWindow object</returns>
        Public ReadOnly Property Window() As AWindow
            Get
                Return m_oWindow
            End Get
        End Property

        ''' <summary>
        ''' The wrapping selected.
        ''' </summary>
        ''' <value>MIREVELWrapping object</value>
        ''' <returns>MIREVELWrapping object</returns>
        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_oWrapping
            End Get
        End Property

        ''' <summary>
        ''' The windowset selected.
        ''' </summary>
        ''' <value>AWindowset object</value>
        ''' <returns>AWindowset object</returns>
        Public ReadOnly Property Windowset() As AWindowset
            Get
                Return m_oWindowset
            End Get
        End Property

        ''' <summary>
        ''' WindowGroup of the current event.
        ''' </summary>
        ''' <value>AWindowGroup object</value>
        ''' <returns>AWindowGroup object</returns>
        Public ReadOnly Property Windowgroup() As AWindowGroup
            Get
                Return m_oWindowGroup
            End Get
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Fills the description context with new empty objects so the four Current properties are
        ''' not Nothing; the window, wrapping, windowset and group stay Nothing.
        ''' </summary>
        Public Sub New()
            m_oCurrentDescription = New Description
            m_oCurrentDescriptionSource = New DescriptionSource
            m_oCurrentDescriptionSegment = New DescriptionSegment
            m_oCurrentDescriptionSection = New DescriptionSection
        End Sub
        Public Sub New(ByVal Desc As Description, ByVal Source As DescriptionSource, ByVal Section As DescriptionSection, ByVal Segment As DescriptionSegment)
            m_oCurrentDescription = Desc
            m_oCurrentDescriptionSource = Source
            m_oCurrentDescriptionSection = Section
            m_oCurrentDescriptionSegment = Segment
        End Sub
        ''' <summary>
        ''' Used when no segment is involved; a new empty segment is supplied so that
        ''' CurrentDescriptionSegment is not Nothing.
        ''' </summary>
        Public Sub New(ByVal Desc As Description, ByVal Source As DescriptionSource, ByVal Section As DescriptionSection)
            m_oCurrentDescription = Desc
            m_oCurrentDescriptionSource = Source
            m_oCurrentDescriptionSection = Section
            m_oCurrentDescriptionSegment = New DescriptionSegment
        End Sub
        ''' <summary>
        ''' Only constructor that records the window, windowset, wrapping and window group; none of
        ''' the arguments is checked.
        ''' </summary>
        Public Sub New(ByVal SourceWindow As AWindow, ByVal SourceWindowset As AWindowset, ByVal SourceWrap As MIREVELWrapping, ByVal SourceWindowGroup As AWindowGroup, ByVal Desc As Description, ByVal Source As DescriptionSource, ByVal Section As DescriptionSection, ByVal Segment As DescriptionSegment)
            m_oCurrentDescription = Desc
            m_oCurrentDescriptionSource = Source
            m_oCurrentDescriptionSection = Section
            m_oCurrentDescriptionSegment = Segment
            m_oWindow = SourceWindow
            m_oWindowset = SourceWindowset
            m_oWrapping = SourceWrap
            m_oWindowGroup = SourceWindowGroup
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds params for use with customdescriptionactions.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CustomDescriptionActionParam

#Region "Variables"
        ''' <summary>
        ''' Context handed to a custom action: the description, its source, the section and the item
        ''' being acted on.
        ''' </summary>
        Private m_oCurrentDescription As Description
        Private m_oCurrentSource As DescriptionSource
        Private m_oCurrentSection As DescriptionSection
        Private m_oCurrentItem As DescriptionItem
#End Region

#Region "Properties"
        Public ReadOnly Property CurrentDescription() As Description
            Get
                Return m_oCurrentDescription
            End Get
        End Property
        Public ReadOnly Property CurrentSource() As DescriptionSource
            Get
                Return m_oCurrentSource
            End Get
        End Property
        Public ReadOnly Property CurrentSection() As DescriptionSection
            Get
                Return m_oCurrentSection
            End Get
        End Property
        Public ReadOnly Property CurrentItem() As DescriptionItem
            Get
                Return m_oCurrentItem
            End Get
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' All four properties get new empty objects.
        ''' </summary>
        Public Sub New()
            m_oCurrentDescription = New Description
            m_oCurrentSource = New DescriptionSource
            m_oCurrentSection = New DescriptionSection
            m_oCurrentItem = New DescriptionItem
        End Sub
        ''' <summary>
        ''' Without a section argument, a new empty section is created so that CurrentSection is not
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal Desc As Description, ByVal Source As DescriptionSource, ByVal Item As DescriptionItem)
            m_oCurrentDescription = Desc
            m_oCurrentSource = Source
            m_oCurrentItem = Item
            m_oCurrentSection = New DescriptionSection
        End Sub

        Public Sub New(ByVal Desc As Description, ByVal Source As DescriptionSource, ByVal Section As DescriptionSection, ByVal Item As DescriptionItem)
            m_oCurrentDescription = Desc
            m_oCurrentSource = Source
            m_oCurrentSection = Section
            m_oCurrentItem = Item
        End Sub
#End Region


    End Class

    Partial Public Class DescriptionList
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Description)

        ''' <summary>
        ''' Uses KeyedCollection's parameterless base constructor, so string keys compare with the
        ''' default case-sensitive equality.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class

#End Region

#End Region

End Class
