' Builds the printed text of a description made of ordered sections; each section holds segments
' keyed by an object such as a window, glass or mull, and each segment holds items. Description's
' private helpers take the copy-to name out of the overall attribute table, find or create
' sections by backend name, and pick line-break counts. DescriptionSection gathers segments
' through AddItem and AddStaticTextItem. PrintSection then renders the header and the visible
' segments, can merge segments whose printed text is identical under one joint prefix list,
' applies token replacements and keeps the result in Text. DescriptionSegment derives its key type
' and default prefix from the runtime type of its key.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Xml
Imports WeltaRia.WindowClassLibrary

Imports WeltaRia.PKDataAccess
Imports System.Drawing
Imports System.Linq

Partial Public Class NonCS_Description
	Inherits VSAPKLibrary

	Partial Public Class Description


#Region "Private Functions"

		''' <summary>
		''' determines correct number of linebreaks between sections
		''' </summary>
		Private Function GetNumberOfLineBreaks(ByVal AddSingleLine As Boolean) As Integer
			' A nonzero section setting always wins; for example, a setting of 3 gives 3 whatever
			' AddSingleLine is. Only when the setting is 0 does AddSingleLine choose between one
			' break and none.
			If Not m_iLineFeedsBetweenSections = 0 Then
				Return m_iLineFeedsBetweenSections
			ElseIf AddSingleLine Then
				Return 1
			Else
				Return 0
			End If
		End Function

		''' <summary>
		'''If "Copy To" field exists, remove table entries and return name. 
		''' </summary>
		Private Function GetCopyToField() As String
			' Stays empty when no row matches, so callers test for String.Empty rather than
			' Nothing.
			Dim sName As String = String.Empty
			Dim lstRecsToDel As New List(Of AttributeRecord)
			' The query is evaluated lazily over m_lstOverallTable, so matching rows are gathered
			' first and removed in a separate loop instead of being removed while the query is
			' still being enumerated.
			Dim lstCopytoRecords = From oAttrRow As AttributeRecord In m_lstOverallTable _
								  Where oAttrRow.Attr1.ToUpper = TABLE_OVERALL_COMMAND_COPY_DESC_TO _
								  Select oAttrRow

			For Each oAttrRow As AttributeRecord In lstCopytoRecords
				' Only the first matching row supplies the name, but every matching row is queued
				' for removal.
				If sName = String.Empty Then
					sName = oAttrRow.AttrValue
				End If
				lstRecsToDel.Add(oAttrRow)
			Next

			'Remove the collected rows from table
			For Each oRowtoDel As AttributeRecord In lstRecsToDel
				m_lstOverallTable.Remove(oRowtoDel)
			Next

			Return sName
		End Function

		''' <summary>
		''' Looks a section up by its backend name and returns an existing one unchanged, ignoring
		''' the display name and order passed in. A new section takes the given order or, if none is
		''' given, (Count + 1) * ORDER_INCREMENT; with two sections already present it gets 3 *
		''' ORDER_INCREMENT.
		''' </summary>
		Private Function GetOrCreateSection(ByVal SectionBackendName As String, ByVal SectionDisplayName As String, ByVal SectionOrder As Nullable(Of Integer)) As DescriptionSection

			Dim sect As DescriptionSection
			sect = m_lstSections.GetSectionByName(SectionBackendName)

			If sect Is Nothing Then
				Dim iOrder As Integer

				If SectionOrder.HasValue AndAlso SectionOrder.HasValue Then
					iOrder = SectionOrder.Value
				Else
					iOrder = (m_lstSections.Count + 1) * ORDER_INCREMENT
				End If


				sect = New DescriptionSection(SectionBackendName, SectionDisplayName, iOrder)
				m_lstSections.Add(sect)
			End If

			Return sect

		End Function

		''' <summary>
		''' For the standard description the copy-to rows are consumed as a side effect, and m_sName
		''' changes only if one of them had a non-empty value. For the line-item name only the flag
		''' is set, and any other name changes nothing.
		''' </summary>
		Private Sub UpdateNameAndIsLIDescription(ByVal name As String)
			If name = STANDARD_DESCRIPTION_NAME Then
				Dim sCopyToField As String = GetCopyToField()
				If Not sCopyToField = String.Empty Then
					m_sName = sCopyToField
				End If
			ElseIf name = LINE_ITEM_DESCRIPTION_FIELD_NAME Then
				m_bIsLineItemDescription = True
			End If
		End Sub

#End Region

	End Class


#Region "DescriptionSection class"

	Partial Public Class DescriptionSection
		Implements IComparable(Of DescriptionSection)

		Private m_sHeaderText As String
		Private m_sHeaderCharacters As String
		Private m_sSectionName As String
		Private m_iOrder As Integer
		Private m_lstSegments As DescriptionSegmentList
		Private m_bVisible As Boolean
		''' <summary>
		''' Nothing means the caller's ShowSectionHeaderDefault decides in PrintSection; True or
		''' False overrides it.
		''' </summary>
		Private m_bHeaderVisible As Nullable(Of Boolean)
		''' <summary>
		''' When True, PrintSection prints identical segment texts once under a joint prefix list.
		''' </summary>
		Private m_bCombineDuplicates As Boolean
		''' <summary>
		''' Forces segment prefixes even when the section has only one segment or one distinct
		''' printed text.
		''' </summary>
		Private m_bShowPrefixonSingleSegment As Boolean

		''' <summary>
		''' Zero means AddLineFeeds falls back to one break or a single space.
		''' </summary>
		Private m_iLineBreaksBetweenSegments As Integer

		''' <summary>
		''' When non-empty, replaces SEGMENT_PREFIX_DEFAULT inside segment prefixes at print time.
		''' </summary>
		Private m_sSegmentPrefix As String
		Private m_bShowPrefix As Boolean

		''' <summary>
		''' Token-to-value pairs applied to the whole printed section, header included.
		''' </summary>
		Private m_dctTokenReplacements As Dictionary(Of String, String)

		''' <summary>
		''' Holds the result of the last PrintSection call and stays empty until the section is
		''' printed.
		''' </summary>
		Private m_sText As String

		Public Property HeaderText() As String
			Get
				Return m_sHeaderText
			End Get
			Set(ByVal value As String)
				m_sHeaderText = value
			End Set
		End Property

		Public Property HeaderCharacters() As String
			Get
				Return m_sHeaderCharacters
			End Get
			Set(ByVal value As String)
				m_sHeaderCharacters = value
			End Set
		End Property


		Public ReadOnly Property Name() As String
			Get
				Return m_sSectionName
			End Get
		End Property

		Public Property Order() As Integer
			Get
				Return m_iOrder
			End Get
			Set(ByVal value As Integer)
				m_iOrder = value
			End Set
		End Property

		Public ReadOnly Property Segments() As DescriptionSegmentList
			Get
				Return m_lstSegments
			End Get
		End Property

		Public Property Visible() As Boolean
			Get
				Return m_bVisible
			End Get
			Set(ByVal value As Boolean)
				m_bVisible = value
			End Set
		End Property

		Public Property HeaderVisible() As Nullable(Of Boolean)
			Get
				Return m_bHeaderVisible
			End Get
			Set(ByVal value As Nullable(Of Boolean))
				m_bHeaderVisible = value
			End Set
		End Property

		Public Property CombineDuplicateSegments() As Boolean
			Get
				Return m_bCombineDuplicates
			End Get
			Set(ByVal value As Boolean)
				m_bCombineDuplicates = value
			End Set
		End Property

		Public Property ShowPrefixOnSingleSegment() As Boolean
			Get
				Return m_bShowPrefixonSingleSegment
			End Get
			Set(ByVal value As Boolean)
				m_bShowPrefixonSingleSegment = value
			End Set
		End Property

		Public Property LineFeedsBetweenSegments() As Integer
			Get
				Return m_iLineBreaksBetweenSegments
			End Get
			Set(ByVal value As Integer)
				m_iLineBreaksBetweenSegments = value
			End Set
		End Property

		Public Property SegmentPrefix() As String
			Get
				Return m_sSegmentPrefix
			End Get
			Set(ByVal value As String)
				m_sSegmentPrefix = value
			End Set
		End Property

		Public Property ShowPrefix() As Boolean
			Get
				Return m_bShowPrefix
			End Get
			Set(ByVal value As Boolean)
				m_bShowPrefix = value
			End Set
		End Property

		Public ReadOnly Property TokenReplacements() As Dictionary(Of String, String)
			Get
				Return m_dctTokenReplacements
			End Get
		End Property

		Public ReadOnly Property Text() As String
			Get
				Return m_sText
			End Get
		End Property

#Region "Constructors"

		''' <summary>
		''' Defaults: visible, header visibility left to the caller, duplicates combined, prefixes
		''' shown, and one line break between segments.
		''' </summary>
		Public Sub New()

			m_sHeaderText = String.Empty
			m_sHeaderCharacters = SECTION_HEADER_CHARS_DEFAULT
			m_sSectionName = String.Empty
			m_iOrder = 1
			m_lstSegments = New DescriptionSegmentList
			m_bVisible = True
			m_bHeaderVisible = Nothing
			m_bCombineDuplicates = True
			m_bShowPrefixonSingleSegment = False

			m_iLineBreaksBetweenSegments = 1

			m_sSegmentPrefix = String.Empty
			m_bShowPrefix = True

			m_dctTokenReplacements = New Dictionary(Of String, String)

			m_sText = String.Empty


		End Sub

		Public Sub New(ByVal SectionName As String)
			Me.New()
			m_sHeaderText = SectionName
			m_sSectionName = SectionName
		End Sub


		Public Sub New(ByVal SectionName As String, ByVal SectionOrder As Integer)
			Me.New()
			m_sHeaderText = SectionName
			m_sSectionName = SectionName
			m_iOrder = SectionOrder
		End Sub

		''' <summary>
		''' The backend name is the lookup key used by GetOrCreateSection; the display name becomes
		''' the header text.
		''' </summary>
		Public Sub New(ByVal SectionBackendName As String, ByVal SectionDisplayName As String, ByVal Order As Integer)
			Me.New()
			m_sSectionName = SectionBackendName
			m_sHeaderText = SectionDisplayName
			m_iOrder = Order

		End Sub

#End Region

#Region "Public Functions"

		''' <summary>
		''' Segments are matched by key. The key index, visual indicator and key type are used only
		''' when the segment is first created, and later calls with the same key just add items to
		''' it.
		''' </summary>
		Public Sub AddItem(ByVal SegmentKey As Object, ByVal KeyType As SegmentKeyType, ByVal KeyIndex As Integer, ByVal VisualIndicator As String, ByVal ItemKeyID As String, ByVal ItemValueID As String, ByVal ItemKeyDisplay As String, ByVal ItemValueDisplay As String, ByVal Visible As Boolean, ByVal Order As Nullable(Of Integer), ByVal ItemDisplay As ItemDisplayType, ByVal ItType As ItemType)

			Dim oSegment As DescriptionSegment = Nothing

			If m_lstSegments.Contains(SegmentKey) Then
				oSegment = m_lstSegments.Item(SegmentKey)
			Else
				oSegment = New DescriptionSegment(SegmentKey, KeyIndex, VisualIndicator, KeyType)
				m_lstSegments.Add(oSegment)
			End If

			oSegment.AddItem(ItemKeyID, ItemValueID, ItemKeyDisplay, ItemValueDisplay, Visible, Order, ItemDisplay, ItType)

		End Sub

		''' <summary>
		''' Same as the overload above, except that a newly created segment also receives the parent
		''' units stack.
		''' </summary>
		Public Sub AddItem(ByVal SegmentKey As Object, ByVal KeyType As SegmentKeyType, ByVal KeyIndex As Integer, ByVal VisualIndicator As String, ByVal ParentUnits As Stack(Of KeyValuePair(Of WeltaRia.AWindow, String)), ByVal ItemKeyID As String, ByVal ItemValueID As String, ByVal ItemKeyDisplay As String, ByVal ItemValueDisplay As String, ByVal Visible As Boolean, ByVal Order As Nullable(Of Integer), ByVal ItemDisplay As ItemDisplayType, ByVal ItType As ItemType)

			Dim oSegment As DescriptionSegment = Nothing

			If m_lstSegments.Contains(SegmentKey) Then
				oSegment = m_lstSegments.Item(SegmentKey)
			Else
				oSegment = New DescriptionSegment(SegmentKey, KeyIndex, VisualIndicator, KeyType, ParentUnits)
				m_lstSegments.Add(oSegment)
			End If

			oSegment.AddItem(ItemKeyID, ItemValueID, ItemKeyDisplay, ItemValueDisplay, Visible, Order, ItemDisplay, ItType)

		End Sub

		''' <summary>
		''' A new segment here comes from the one-argument constructor, which infers its key type
		''' and prefix from the key's runtime type. The ready-made item is appended directly without
		''' going through the segment's AddItem.
		''' </summary>
		Public Sub AddItem(ByVal SegmentKey As Object, ByVal KeyType As SegmentKeyType, ByVal Item As DescriptionItem)

			Dim oSegment As DescriptionSegment = Nothing

			If m_lstSegments.Contains(SegmentKey) Then
				oSegment = m_lstSegments.Item(SegmentKey)
			Else
				oSegment = New DescriptionSegment(SegmentKey)
				m_lstSegments.Add(oSegment)
			End If

			oSegment.Items.Add(Item)

		End Sub


		''' <summary>
		''' With no segments yet, the text is not stored anywhere.
		''' </summary>
		Public Sub AddStaticTextItem(ByVal Text As String, ByVal PrevItem As String)
			'adds the static text to every segment
			For Each oSegment As DescriptionSegment In m_lstSegments
				oSegment.AddStaticText(Text, PrevItem)
			Next
		End Sub


		''' <summary>
		''' If no segment exists, a Text-type segment keyed by the text itself is created with index
		''' 1 so that the static text still appears.
		''' </summary>
		Public Sub AddStaticTextItem(ByVal Text As String, ByVal Order As Nullable(Of Integer))
			If m_lstSegments.Count > 0 Then
				For Each oSegment As DescriptionSegment In m_lstSegments
					oSegment.AddStaticText(Text, Order)
				Next
			Else
				Dim oSegment As New DescriptionSegment(Text, 1, Nothing, SegmentKeyType.Text)
				m_lstSegments.Add(oSegment)
				oSegment.AddStaticText(Text, Order)
			End If
		End Sub

		''' <summary>
		''' Overwrites an existing token instead of raising an error on a duplicate key.
		''' </summary>
		Public Sub AddTokenReplacement(ByVal Key As String, ByVal Value As String)

			If m_dctTokenReplacements.ContainsKey(Key) Then
				m_dctTokenReplacements(Key) = Value
			Else
				m_dctTokenReplacements.Add(Key, Value)
			End If
		End Sub

#End Region

#Region "Actions"

		''' <summary>
		''' Renders the header, then the visible segments, either one by one or merged by identical
		''' text, and finally replaces tokens. LastItemEndsLine is passed by reference into each
		''' segment's PrintSegment and then read by AddLineFeeds to decide on separators.
		''' </summary>
		Public Function PrintSection(ByVal ShowSectionHeaderDefault As Boolean, ByVal AllEndLines As Boolean, ByRef LastItemEndsLine As Boolean) As String

			Dim SecBuilder As New System.Text.StringBuilder


			If (m_bHeaderVisible = True OrElse (Not m_bHeaderVisible.HasValue AndAlso ShowSectionHeaderDefault)) Then 'if header is hidden, skip. Should work for both "Nothing" and "false"
				If Not m_sHeaderCharacters = String.Empty Then
					' With header characters "**" and header text "Frame" the header reads "**
					' Frame **"; with no characters only the text is printed.
					SecBuilder.Append(m_sHeaderCharacters)
					SecBuilder.Append(" ")
				End If

				SecBuilder.Append(m_sHeaderText)

				If Not m_sHeaderCharacters = String.Empty Then
					SecBuilder.Append(" ")
					SecBuilder.Append(m_sHeaderCharacters)
				End If
			End If


			' Maps each distinct printed text to the prefixes of the segments that produced it, in
			' the order they are met.
			Dim dctSegments As New Dictionary(Of String, List(Of String))
			For Each oSegment As DescriptionSegment In m_lstSegments
				If oSegment.Visible Then
					Dim sPrintedSegment As String = oSegment.PrintSegment(AllEndLines, LastItemEndsLine)
					Dim sPrefix As String = oSegment.SegmentPrefix

					If m_bCombineDuplicates Then
						If dctSegments.ContainsKey(sPrintedSegment) Then
							Dim lstPrefixes As List(Of String) = dctSegments.Item(sPrintedSegment)
							lstPrefixes.Add(sPrefix)
						Else
							Dim lst As New List(Of String)
							lst.Add(sPrefix)
							dctSegments.Add(sPrintedSegment, lst)
						End If
					Else
						' Separators go only between pieces, so nothing precedes the first piece
						' when the header is hidden.
						If SecBuilder.Length > 0 Then
							AddLineFeeds(SecBuilder, LastItemEndsLine)
						End If

						If m_bShowPrefix Then
							' This counts every segment in the section, hidden ones included,
							' whereas the combined path below counts distinct printed texts.
							If m_lstSegments.Count > 1 OrElse m_bShowPrefixonSingleSegment Then
								'override the default prefix
								If Not m_sSegmentPrefix = String.Empty Then
									sPrefix = sPrefix.Replace(SEGMENT_PREFIX_DEFAULT, m_sSegmentPrefix)
								End If
								If AllEndLines Then
									' With AllEndLines, each line of the segment carries the
									' prefix; prefix "Unit 2" and text "A" newline "B" give "Unit
									' 2: A" newline "Unit 2: B".
									sPrintedSegment = sPrintedSegment.Replace(Environment.NewLine, Environment.NewLine + sPrefix + ": ")
								End If
								sPrintedSegment = sPrefix + ": " + sPrintedSegment
							End If
						End If

						SecBuilder.Append(sPrintedSegment)

					End If
				End If
			Next

			'print the combined segments
			If m_bCombineDuplicates Then
				For Each sPrintedSegment As String In dctSegments.Keys

					If SecBuilder.Length > 0 Then
						AddLineFeeds(SecBuilder, LastItemEndsLine)
					End If

					' A single distinct text is printed without a prefix unless
					' ShowPrefixOnSingleSegment is set, and no text gets a prefix when ShowPrefix
					' is off.
					If Not m_bShowPrefix OrElse (dctSegments.Count = 1 AndAlso Not m_bShowPrefixonSingleSegment) Then
						SecBuilder.Append(sPrintedSegment)
					Else

						Dim lstPrefixes As List(Of String) = dctSegments.Item(sPrintedSegment)
						Dim prefBuilder As New System.Text.StringBuilder
						For ipref As Integer = 0 To lstPrefixes.Count - 1
							Dim sPref As String = lstPrefixes(ipref)

							' Only the first prefix is overridden; later ones lose "Unit ", so
							' prefixes "Unit 1", "Unit 2" and "Unit 3" sharing one text print as
							' "Unit 1, 2, 3: text".
							If ipref = 0 Then
								If Not m_sSegmentPrefix = String.Empty Then
									sPref = sPref.Replace(SEGMENT_PREFIX_DEFAULT, m_sSegmentPrefix)
								End If
							Else
								sPref = sPref.Replace("Unit ", "")
							End If

							prefBuilder.Append(sPref)
							If ipref <> lstPrefixes.Count - 1 Then
								prefBuilder.Append(", ")
							Else
								prefBuilder.Append(": ")
							End If
						Next

						Dim sPrefix As String = prefBuilder.ToString
						SecBuilder.Append(sPrefix)
						If AllEndLines Then
							' Continuation lines repeat the whole joint prefix, which already ends
							' in ": ".
							SecBuilder.Append(sPrintedSegment.Replace(Environment.NewLine, Environment.NewLine + sPrefix))
						Else
							SecBuilder.Append(sPrintedSegment)
						End If
					End If


				Next
			End If

			'Find and replace tokens.
			For Each sToken As String In m_dctTokenReplacements.Keys
				' Each replacement is padded with a space on both sides, so token "{X}" with value
				' "4" becomes " 4 ". Tokens are applied one after another, so a later token can
				' match text produced by an earlier one.
				SecBuilder = SecBuilder.Replace(sToken, " " & m_dctTokenReplacements(sToken) & " ")
			Next

			m_sText = SecBuilder.ToString

			Return m_sText
		End Function

		''' <summary>
		''' Supplies the shared attribute list for both PrintDebugInfo and TraceDebugInfo.
		''' </summary>
		Private Iterator Function GetDebugProperties() As IEnumerable(Of KeyValuePair(Of String, String))
			Yield New KeyValuePair(Of String, String)("Name", m_sSectionName)
			Yield New KeyValuePair(Of String, String)("HeaderText", m_sHeaderText)
			Yield New KeyValuePair(Of String, String)("Order", m_iOrder.ToString())
			Yield New KeyValuePair(Of String, String)("Visible", m_bVisible.ToString())
		End Function

		''' <summary>
		''' Writes a Section element with the debug properties as attributes, then a
		''' TokenReplacements child, then a Segments child with a Count attribute that each segment
		''' fills in itself. The last two end calls close Segments and then Section.
		''' </summary>
		Public Sub PrintDebugInfo(ByVal DebugXML As XmlWriter)

			DebugXML.WriteStartElement("Section")
			For Each keyValuePair In GetDebugProperties()
				DebugXML.WriteAttributeString(keyValuePair.Key, keyValuePair.Value)
			Next

			DebugXML.WriteStartElement("TokenReplacements")
			For Each sKey As String In m_dctTokenReplacements.Keys
				DebugXML.WriteStartElement("Entry")
				DebugXML.WriteAttributeString("Token", sKey)
				DebugXML.WriteAttributeString("Replacement", m_dctTokenReplacements.Item(sKey))
				DebugXML.WriteEndElement()
			Next
			DebugXML.WriteEndElement()

			DebugXML.WriteStartElement("Segments")
			DebugXML.WriteAttributeString("Count", m_lstSegments.Count.ToString)
			For Each seg As DescriptionSegment In m_lstSegments
				seg.PrintDebugInfo(DebugXML)
			Next
			DebugXML.WriteEndElement()
			DebugXML.WriteEndElement()
		End Sub

		''' <summary>
		''' Walks the debug properties and token pairs, then has each segment trace itself.
		''' </summary>
		Public Sub TraceDebugInfo()
			For Each keyValuePair In GetDebugProperties()
			Next

			For Each keyValuePair As KeyValuePair(Of String, String) In m_dctTokenReplacements
			Next

			For Each seg As DescriptionSegment In m_lstSegments
				seg.TraceDebugInfo()
			Next
		End Sub

#End Region

		''' <summary>
		''' Sorts only the items inside each segment; neither the segment list nor the sections are
		''' reordered here, and sections order themselves through CompareTo.
		''' </summary>
		Public Sub Sort()

			For Each segment As DescriptionSegment In m_lstSegments
				segment.Sort()
			Next
		End Sub

		''' <summary>
		''' Orders ascending by Order; for example, this section at 20 compared with another at 10
		''' returns 1, and equal orders return 0.
		''' </summary>
		Public Function CompareTo(other As DescriptionSection) As Integer Implements IComparable(Of DescriptionSection).CompareTo
			If other.Order > m_iOrder Then Return -1
			If other.Order < m_iOrder Then Return 1
			Return 0
		End Function


		''' <summary>
		''' Follows the same rule as GetNumberOfLineBreaks but uses this section's setting. When
		''' zero breaks result, a single space still separates the pieces so that they do not run
		''' together.
		''' </summary>
		Private Sub AddLineFeeds(ByVal SecBuilder As System.Text.StringBuilder, ByVal AddSingleLine As Boolean)

			Dim iBreaksToAdd As Integer

			If Not m_iLineBreaksBetweenSegments = 0 Then
				iBreaksToAdd = m_iLineBreaksBetweenSegments
			ElseIf AddSingleLine Then
				iBreaksToAdd = 1
			Else
				iBreaksToAdd = 0
			End If

			If iBreaksToAdd > 0 Then
				For iBreaks As Integer = 1 To iBreaksToAdd
					SecBuilder.AppendLine()
				Next
			Else
				SecBuilder.Append(" ")
			End If

		End Sub

	End Class

#End Region

#Region "DescriptionSegment class"

	Partial Public Class DescriptionSegment

		Private m_oKey As Object
		Private m_eKeyType As SegmentKeyType
		Private m_lstItems As DescriptionItemList
		Private m_iUnitIndex As Integer
		Private m_sSegmentPrefix As String
		''' <summary>
		''' Defaults to a comma; PrintSegment presumably uses it between items.
		''' </summary>
		Private m_sItemDelimeter As String
		Private m_bVisible As Boolean


#Region "Constructors"

		''' <summary>
		''' Defaults to a new Window key with the Window type and an empty prefix, unlike the
		''' one-argument constructor.
		''' </summary>
		Public Sub New()
			m_oKey = New Window
			m_eKeyType = SegmentKeyType.Window
			m_lstItems = New DescriptionItemList
			m_iUnitIndex = 1
			m_sSegmentPrefix = String.Empty
			m_sItemDelimeter = ","
			m_bVisible = True
		End Sub

		Public Sub New(ByVal SegmentKey As Object)
			m_oKey = SegmentKey

			' The checks compare exact types, so an instance of a subclass matches none of them,
			' and the key type keeps its default value.
			If SegmentKey.GetType Is GetType(AWindow) Then
				m_eKeyType = SegmentKeyType.Window
			ElseIf SegmentKey.GetType Is GetType(AWindowset) Then
				m_eKeyType = SegmentKeyType.Windowset
			ElseIf SegmentKey.GetType Is GetType(MIREVELWrapping) Then
				m_eKeyType = SegmentKeyType.Wrapping
			ElseIf SegmentKey.GetType Is GetType(MIREVELCommon) Then
				m_eKeyType = SegmentKeyType.Common
			ElseIf SegmentKey.GetType Is GetType(AWindowGroup) Then
				m_eKeyType = SegmentKeyType.Windowgroup
			ElseIf SegmentKey.GetType Is GetType(Glass) Then
				m_eKeyType = SegmentKeyType.Glass
			ElseIf SegmentKey.GetType Is GetType(Mull) Then
				m_eKeyType = SegmentKeyType.Mull
			End If

			' Any type without its own prefix, Window and Common included, gets
			' SEGMENT_PREFIX_DEFAULT, which a section's SegmentPrefix can later replace at print
			' time.
			Select Case m_eKeyType
				Case SegmentKeyType.Glass
					m_sSegmentPrefix = SEGMENT_PREFIX_GLASS
				Case SegmentKeyType.Windowset
					m_sSegmentPrefix = SEGMENT_PREFIX_WINDOWSET
				Case SegmentKeyType.Wrapping
					m_sSegmentPrefix = SEGMENT_PREFIX_WRAPPING
				Case SegmentKeyType.Mull
					m_sSegmentPrefix = "Mull"
				Case SegmentKeyType.Text
					m_sSegmentPrefix = String.Empty
				Case Else
					m_sSegmentPrefix = SEGMENT_PREFIX_DEFAULT
			End Select


			m_lstItems = New DescriptionItemList
			m_iUnitIndex = 1
			m_sItemDelimeter = ","
			m_bVisible = True


		End Sub

#End Region

#Region "Properties"

		Public Property Key() As Object
			Get
				Return m_oKey
			End Get
			Set(ByVal value As Object)
				m_oKey = value
			End Set
		End Property

		Public Property KeyType() As SegmentKeyType
			Get
				Return m_eKeyType
			End Get
			Set(ByVal value As SegmentKeyType)
				m_eKeyType = value
			End Set
		End Property

		Public ReadOnly Property Items() As DescriptionItemList
			Get
				Return m_lstItems
			End Get
		End Property

		Public Property UnitIndex() As Integer
			Get
				Return m_iUnitIndex
			End Get
			Set(ByVal value As Integer)
				m_iUnitIndex = value
			End Set
		End Property

		Public Property SegmentPrefix() As String
			Get
				Return m_sSegmentPrefix
			End Get
			Set(ByVal value As String)
				m_sSegmentPrefix = value
			End Set
		End Property

		Public Property ItemDelimeter() As String
			Get
				Return m_sItemDelimeter
			End Get
			Set(ByVal value As String)
				m_sItemDelimeter = value
			End Set
		End Property

		''' <summary>
		''' PrintSection skips segments whose Visible is False, but they still count toward the
		''' single-segment prefix test.
		''' </summary>
		Public Property Visible() As Boolean
			Get
				Return m_bVisible
			End Get
			Set(ByVal value As Boolean)

				m_bVisible = value
			End Set
		End Property

#End Region


	End Class

#End Region

End Class
