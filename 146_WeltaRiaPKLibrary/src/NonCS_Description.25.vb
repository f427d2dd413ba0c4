' Holds the data structures a description builder works with: keyed collections of descriptions,
' sections, segments and items, plus settings objects that assemble text for line-item
' descriptions. DescriptionSegmentList searches each segment's DescriptionItemList by key, so item
' lookups go from segments down to items. clsDescription carries attribute table numbers and
' product header text, and can own clsCustomDescription objects keyed by table number, each
' configured from its table through MIREVELCommon.LookupAttribute. A clsCustomDescription is
' filled with AddItem and then turned into one string by BuildDescription, which sorts, merges or
' prefixes entries that share an order and trims the result to a length limit. DescriptionGroup
' accumulates text with a per-group delimiter, and SortDescGroupByOrder orders clsDescriptionGroup
' instances by their Order field.
Option Explicit On

Imports System.Collections
Imports System.Text.RegularExpressions.Regex
Imports System.Text
Imports WeltaRia.Application
Imports WeltaRia.Ruleset
Imports System.Collections.Generic
Imports WeltaRia.UnitDataStructure

Partial Public Class NonCS_Description
    Inherits VSAPKLibrary

#Region "  VEGA class and keyed collection definitions "

    Partial Public Class DescriptionList
        Inherits Collections.ObjectModel.KeyedCollection(Of String, Description)

        ''' <summary>
        ''' Each description is keyed by its Name, so two descriptions with the same Name cannot
        ''' both be held; KeyedCollection.Add throws on a duplicate key.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As Description) As String
            Return item.Name
        End Function

        ''' <summary>
        ''' Scans the items linearly comparing Name, rather than going through the key dictionary,
        ''' so it also works while the collection has never held an item.
        ''' </summary>
        Public Function ContainsKey(ByVal Key As String) As Boolean
            For Each D As Description In Me.Items
                If D.Name = Key Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Adds only when no item already uses the name. On a duplicate it writes a warning with
        ''' the item's debug string through the descriptions trace switch and returns False instead
        ''' of letting Add throw; it returns True when the item was added.
        ''' </summary>
        Public Function AddSafe(ByVal item As Description) As Boolean
            If ContainsKey(item.Name) Then
                FenmeroTrace.WriteLineIf(FenmeroTrace.Descriptions.TraceWarning, _
                  "<{0}> was not added because a description with the same name has already been defined.", New Object() {item.ToDebugString}, "AddSafe")
                Return False
            Else
                Add(item)
                Return True
            End If
        End Function


        ''' <summary>
        ''' Asks each description, in collection order, to write its own debug trace.
        ''' </summary>
        Public Sub TraceDebugInfo()
            For Each desc As Description In Me
                desc.TraceDebugInfo()
            Next
        End Sub
    End Class


    Public Class DescriptionSectionList
        Inherits Collections.ObjectModel.KeyedCollection(Of String, DescriptionSection)

        ''' <summary>
        ''' Sections are keyed by Name, the same property ContainsKey below compares against.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As DescriptionSection) As String
            Return item.Name
        End Function

        ''' <summary>
        ''' Linear scan by Name that works even while the collection is empty.
        ''' </summary>
        Public Function ContainsKey(ByVal Key As String) As Boolean
            For Each Sec As DescriptionSection In Me.Items
                If Sec.Name = Key Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Reorders the underlying list in place using DescriptionSection's own comparison; the
        ''' cast holds because a KeyedCollection built with the default constructor stores its items
        ''' in a List(Of T). Only positions change, so lookups through the key dictionary still find
        ''' the same sections.
        ''' </summary>
        Public Shadows Sub Sort()
            CType(Me.Items, List(Of DescriptionSection)).Sort()
        End Sub

        ''' <summary>
        ''' Returns the section stored under Key, or Nothing when the key is absent. The key
        ''' dictionary is Nothing until the first item is added, so an empty list also yields
        ''' Nothing rather than throwing.
        ''' </summary>
        Public Function GetSectionByName(ByVal Key As String) As DescriptionSection
            Dim Sec As DescriptionSection = Nothing
            If Dictionary IsNot Nothing Then
                Dictionary.TryGetValue(Key, Sec)
            End If
            Return Sec
        End Function
    End Class

    Public Class DescriptionSegmentList
        Inherits Collections.ObjectModel.KeyedCollection(Of Object, DescriptionSegment)
        ''' <summary>
        ''' Segments are keyed by an Object taken from each segment's Key, so any key type with
        ''' usable equality can index the list.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As DescriptionSegment) As Object
            Return item.Key
        End Function

        ''' <summary>
        ''' Looks up ItemName in every segment's item list and collects the hits in segment order;
        ''' segments without such an item contribute nothing, so the result may be empty but is
        ''' never Nothing. Example: three segments where only the first and third hold the key give
        ''' a two-element list.
        ''' </summary>
        Public Function GetItemsByName(ByVal ItemName As String) As List(Of DescriptionItem)
            Dim RetList As New List(Of DescriptionItem)
            Dim It As DescriptionItem

            For Each Seg As DescriptionSegment In Items
                It = Seg.Items.GetItemByName(ItemName)
                If It IsNot Nothing Then
                    RetList.Add(It)
                End If
            Next

            Return RetList
        End Function

        ''' <summary>
        ''' Same search as GetItemsByName but keeps the owning segment with each item, so a caller
        ''' can tell which segment each match came from; segments with no match are left out.
        ''' </summary>
        Public Function GetSegItemsByItemName(ByVal ItemName As String) As Dictionary(Of DescriptionSegment, DescriptionItem)
            Dim RetLookup As New Dictionary(Of DescriptionSegment, DescriptionItem)
            Dim It As DescriptionItem

            For Each Seg As DescriptionSegment In Items
                It = Seg.Items.GetItemByName(ItemName)
                If (It IsNot Nothing) Then
                    RetLookup.Add(Seg, It)
                End If
            Next

            Return RetLookup
        End Function
    End Class

    Public Class DescriptionItemList
        Inherits Collections.ObjectModel.KeyedCollection(Of String, DescriptionItem)
        ''' <summary>
        ''' Items are keyed by KeyID, not by a display name, so GetItemByName below is a lookup on
        ''' KeyID.
        ''' </summary>
        Protected Overrides Function GetKeyForItem(ByVal item As DescriptionItem) As String
            Return item.KeyID
        End Function

        ''' <summary>
        ''' Sorts the underlying list in place with DescriptionItem's own comparison; the key
        ''' dictionary is unaffected because only the order changes.
        ''' </summary>
        Public Shadows Sub Sort()
            CType(Me.Items, List(Of DescriptionItem)).Sort()
        End Sub

        ''' <summary>
        ''' Returns the item whose KeyID equals Key, or Nothing when none does or when the list has
        ''' never held an item and its dictionary is still Nothing.
        ''' </summary>
        Public Function GetItemByName(ByVal Key As String) As DescriptionItem
            Dim Item As DescriptionItem = Nothing
            If Me.Dictionary IsNot Nothing Then
                Me.Dictionary.TryGetValue(Key, Item)
            End If
            Return Item
        End Function

    End Class

#End Region

#Region "  Added to support Option Description Writer "

    '************************************************************************************************************
    Public Class clsDescription

        ''' <summary>
        ''' Units checked by RestrictedUnitsContainSub; the list starts empty and may be replaced
        ''' wholesale through RestrictedUnits.
        ''' </summary>
        Private _restrictedUnits As List(Of AWindow) = New List(Of AWindow)
        ''' <summary>
        ''' Lookup source handed over by the three-argument constructor; it stays Nothing for the
        ''' other constructors unless OriginalCommon is set.
        ''' </summary>
        Private _origCommon As MIREVELCommon = Nothing

        Public DescGroupList As List(Of clsDescriptionGroup) = New List(Of clsDescriptionGroup)
        Public FullLineItemDescription As String
        ''' <summary>
        ''' Starting values for two order counters; nothing in this class changes them, so callers
        ''' read and advance them.
        ''' </summary>
        Public NextQuestionGroupOrder As Integer = 30
        Public NextWrappingGroupOrder As Integer = 999
        Public IsAdditionalDescription As Boolean = False
        ''' <summary>
        ''' Name of the field the finished text is stored to; every constructor sets it, falling
        ''' back to LINE_ITEM_DESCRIPTION_FIELD_NAME.
        ''' </summary>
        Public StoreTo As String
        ''' <summary>
        ''' Custom descriptions keyed by attribute table number; only the three-argument constructor
        ''' fills it, otherwise the property below creates it empty on first access.
        ''' </summary>
        Private CustomDescList As Dictionary(Of Integer, clsCustomDescription)
        ''' <summary>
        ''' Attribute table numbers for overall, group and option settings; SetAttrTable overrides
        ''' them, and a value differing from these defaults marks the description as additional.
        ''' </summary>
        Public AttrTableOverallSettings As String = "12"
        Public AttrTableGroupSettings As String = "13"
        Public AttrTableOptionSettings As String = "14"
        ''' <summary>
        ''' Header values keyed by name; repeated keys are joined rather than replaced, see
        ''' AddProductHeaderInfo.
        ''' </summary>
        Private ProductHeaderInfo As New Dictionary(Of String, String)

        Public Sub New()
            StoreTo = LINE_ITEM_DESCRIPTION_FIELD_NAME
        End Sub

        ''' <summary>
        ''' An empty or all-blank sLoc falls back to the default line-item field; sLoc must not be
        ''' Nothing because Trim is called on it.
        ''' </summary>
        Public Sub New(ByVal sLoc As String)
            If Len(sLoc.Trim) > 0 Then
                StoreTo = sLoc
            Else
                StoreTo = LINE_ITEM_DESCRIPTION_FIELD_NAME
            End If
        End Sub

        ''' <summary>
        ''' Builds one clsCustomDescription per distinct table number found in dict's values, with
        ''' the dictionary key as that description's target field. Values that do not parse as
        ''' integers are skipped, and when two keys name the same table only the first one
        ''' enumerated is kept. Example: {"NoteA": "21", "NoteB": "21", "NoteC": "x"} gives a single
        ''' entry for table 21 storing to NoteA.
        ''' </summary>
        Public Sub New(ByVal sLoc As String, ByVal dict As IDictionary(Of String, String), ByVal SourceCommon As MIREVELCommon)
            If Len(sLoc.Trim) > 0 Then
                StoreTo = sLoc
            Else
                StoreTo = LINE_ITEM_DESCRIPTION_FIELD_NAME
            End If

            CustomDescList = New Dictionary(Of Integer, clsCustomDescription)
            Dim iTable As Integer
            For Each sKey As String In dict.Keys
                If Integer.TryParse(dict(sKey), iTable) AndAlso Not CustomDescList.ContainsKey(iTable) Then
                    CustomDescList.Add(iTable, New clsCustomDescription(sKey, iTable, SourceCommon))
                End If
            Next

            _origCommon = SourceCommon
        End Sub

        ''' <summary>
        ''' Never returns Nothing on read: a missing dictionary is created empty on first access.
        ''' Setting it to Nothing is allowed, and the next read creates a fresh one.
        ''' </summary>
        Public Property CustomDescriptionList() As Dictionary(Of Integer, clsCustomDescription)
            Get
                If CustomDescList Is Nothing Then
                    CustomDescList = New Dictionary(Of Integer, clsCustomDescription)
                End If
                Return CustomDescList
            End Get
            Set(ByVal Value As Dictionary(Of Integer, clsCustomDescription))
                CustomDescList = Value
            End Set
        End Property

        Public Property RestrictedUnits() As List(Of AWindow)
            Get
                Return _restrictedUnits
            End Get
            Set(ByVal Value As List(Of AWindow))
                _restrictedUnits = Value
            End Set
        End Property

        Public Property OriginalCommon() As MIREVELCommon
            Get
                Return _origCommon
            End Get
            Set(ByVal Value As MIREVELCommon)
                _origCommon = Value
            End Set
        End Property

        ''' <summary>
        ''' The code is trimmed and upper-cased before it is compared with the three table-name
        ''' constants; an unmatched code changes nothing. Pointing a level at a table other than its
        ''' default sets IsAdditionalDescription, and this method never clears it again. Example: a
        ''' section code with "13" only stores "13", while "25" stores it and sets the flag.
        ''' </summary>
        Public Sub SetAttrTable(ByVal sCode As String, ByVal sTable As String)
            Select Case sCode.Trim.ToUpper
                Case FULL_DESC_OVERALL_TABLE_NAME
                    AttrTableOverallSettings = sTable
                    If sTable <> "12" Then
                        IsAdditionalDescription = True
                    End If
                Case FULL_DESC_SECTION_TABLE_NAME
                    AttrTableGroupSettings = sTable
                    If sTable <> "13" Then
                        IsAdditionalDescription = True
                    End If
                Case FULL_DESC_ITEM_TABLE_NAME
                    AttrTableOptionSettings = sTable
                    If sTable <> "14" Then
                        IsAdditionalDescription = True
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' A new key is stored as given; for a key already present, the new value is appended after
        ''' a comma and space. Example: adding "Size" with "A" and then "B" leaves "A, B".
        ''' </summary>
        Public Sub AddProductHeaderInfo(ByVal sKey As String, ByVal sVal As String)
            If Not ProductHeaderInfo.ContainsKey(sKey) Then
                ProductHeaderInfo.Add(sKey, sVal)
            Else
                ProductHeaderInfo(sKey) = ProductHeaderInfo(sKey) & ", " & sVal
            End If
        End Sub

        ''' <summary>
        ''' Returns the accumulated value for the key, or an empty string when the key was never
        ''' added.
        ''' </summary>
        Public Function GetProductHeaderInfo(ByVal sKey As String) As String
            Dim sRet As String = ""
            If ProductHeaderInfo.ContainsKey(sKey) Then
                sRet = ProductHeaderInfo(sKey)
            End If
            Return sRet
        End Function

        ''' <summary>
        ''' Matches by sub-unit name and both start coordinates rather than by object reference, so
        ''' a different AWindow instance with the same name at the same place counts as found; the
        ''' loop stops at the first match.
        ''' </summary>
        Public Function RestrictedUnitsContainSub(ByVal SubUnit As AWindow) As Boolean
            Dim bFound As Boolean = False
            For Each Unit As AWindow In _restrictedUnits
                If Unit.SubUnitName = SubUnit.SubUnitName AndAlso Unit.StartX = SubUnit.StartX AndAlso Unit.StartY = SubUnit.StartY Then
                    bFound = True
                    Exit For
                End If
            Next
            Return bFound
        End Function

    End Class
    '************************************************************************************************************

    Public Class clsCustomDescription
        ''' <summary>
        ''' Entries collected through AddItem; BuildDescription sorts and edits this list in place.
        ''' </summary>
        Public Items As New List(Of CustomItem)
        Public StoreTo As String
        ''' <summary>
        ''' Maximum length of the built text; zero means no limit, and the table constructor turns
        ''' negative values into zero.
        ''' </summary>
        Public LengthLimit As Integer
        Public CurrentLength As Integer = 0
        ''' <summary>
        ''' Text placed between entries; BuildDescription includes its length in every limit check,
        ''' even for the first entry, which gets no delimiter.
        ''' </summary>
        Public Delim As String
        ''' <summary>
        ''' Label put before the unit number when entries sharing an order have differing text,
        ''' giving text such as "Loc 2: Clear".
        ''' </summary>
        Public Prefix As String
        ''' <summary>
        ''' When True, entries that share an order and have identical text collapse to one entry.
        ''' </summary>
        Public RemoveDuplicates As Boolean

        ''' <summary>
        ''' Defaults: no length limit, a single space between entries, the default segment prefix
        ''' and duplicate removal on.
        ''' </summary>
        Public Sub New(ByVal sLoc As String)
            StoreTo = sLoc
            LengthLimit = 0
            Delim = " "
            Prefix = SEGMENT_PREFIX_DEFAULT
            RemoveDuplicates = True
        End Sub

        Public Sub New(ByVal sLoc As String, ByVal iLimit As Integer, ByVal sDelim As String)
            StoreTo = sLoc
            LengthLimit = iLimit
            Delim = sDelim
            Prefix = SEGMENT_PREFIX_DEFAULT
            RemoveDuplicates = True
        End Sub

        Public Sub New(ByVal sLoc As String, ByVal iLimit As Integer, ByVal sDelim As String, ByVal sPrefix As String, ByVal bRemoveDups As Boolean)
            StoreTo = sLoc
            LengthLimit = iLimit
            Delim = sDelim
            Prefix = sPrefix
            RemoveDuplicates = bRemoveDups
        End Sub

        ''' <summary>
        ''' Reads the settings for one attribute table through LookupAttribute. AllEndLines "TRUE"
        ''' (trimmed, any case) puts each entry on its own line and overrides Delimeter; otherwise a
        ''' non-blank Delimeter gets one space added, so "," becomes ", ", and a blank one leaves
        ''' the single space. A blank LocationPrefix keeps the default prefix, and only "FALSE"
        ''' turns duplicate removal off.
        ''' </summary>
        Public Sub New(ByVal sLoc As String, ByVal iTable As Integer, ByVal SourceCommon As MIREVELCommon)
            StoreTo = sLoc

            Dim sTemp As String = SourceCommon.LookupAttribute(iTable, "LineLimit", "N/A", "N/A")
            ' TryParse leaves LengthLimit at zero when the text is not a number, so a missing or
            ' non-numeric LineLimit means no limit.
            Integer.TryParse(sTemp, LengthLimit)
            If LengthLimit < 0 Then
                LengthLimit = 0
            End If

            Delim = " "
            sTemp = SourceCommon.LookupAttribute(iTable, "AllEndLines", "N/A", "N/A")
            If sTemp.Trim.ToUpper = "TRUE" Then
                Delim = vbCrLf
            Else
                sTemp = SourceCommon.LookupAttribute(iTable, "Delimeter", "N/A", "N/A").Trim
                If Len(sTemp) > 0 Then
                    Delim = sTemp & " "
                End If
            End If

            Prefix = SEGMENT_PREFIX_DEFAULT
            sTemp = SourceCommon.LookupAttribute(iTable, "LocationPrefix", "N/A", "N/A").Trim
            If Len(sTemp) > 0 Then
                Prefix = sTemp
            End If

            RemoveDuplicates = True
            sTemp = SourceCommon.LookupAttribute(iTable, "RemoveDuplicates", "N/A", "N/A")
            If sTemp.Trim.ToUpper = "FALSE" Then
                RemoveDuplicates = False
            End If
        End Sub

        ''' <summary>
        ''' Entries with an order of zero or below, or with empty text, are dropped silently; iUnit
        ''' defaults to 1 and serves both for sorting within an order and as the number in a prefix.
        ''' </summary>
        Public Sub AddItem(ByVal iOrder As Integer, ByVal sItem As String, Optional ByVal iUnit As Integer = 1)
            If iOrder > 0 AndAlso Len(sItem) > 0 Then
                Items.Add(New CustomItem(iOrder, sItem, iUnit))
            End If
        End Sub

        ''' <summary>
        ''' Works in two passes over Items, which it changes in place. First it sorts by order and
        ''' unit and walks each run of entries sharing an order: a run whose texts are all equal is
        ''' cut to its first entry when RemoveDuplicates is on, otherwise every entry in the run
        ''' gets the prefix and unit number. Then it joins the remaining texts with Delim. Removed
        ''' entries and added prefixes stay in Items afterward.
        ''' </summary>
        Public Function BuildDescription() As String
            Dim i As Integer
            Dim sb As New StringBuilder

            ' Sorting first makes entries with the same order adjacent, which
            ' FindAllMatchesByOrder needs, and puts the lowest unit first within each order.
            Items.Sort()
            i = 0

            Dim Matches As List(Of CustomItem)
            Dim bAllSame As Boolean
            Dim j As Integer
            Dim sFirst As String
            Dim sText As String

            While i < Items.Count
                ' Example with prefix "Loc": (5,"Grid",1), (5,"Grid",2), (7,"Tint",1),
                ' (7,"Clear",2) leaves "Grid" once for order 5 and turns order 7 into "Loc 1:
                ' Tint" and "Loc 2: Clear".
                Matches = FindAllMatchesByOrder(i)
                If Matches.Count > 1 Then
                    sFirst = Matches(0).DisplayText
                    j = 1
                    bAllSame = True
                    While j < Matches.Count AndAlso bAllSame
                        If Matches(j).DisplayText <> sFirst Then
                            bAllSame = False
                        End If
                        j += 1
                    End While

                    If bAllSame AndAlso RemoveDuplicates Then
                        ' Keeps the first entry of the run and removes the rest, so the next run
                        ' starts at i + 1. A run of identical texts with RemoveDuplicates off goes
                        ' to the Else branch and is prefixed instead.
                        Items.RemoveRange(i + 1, Matches.Count - 1)
                        i += 1
                    Else
                        For Each Match As CustomItem In Matches
                            Match.AddPrefix(Prefix)
                        Next
                        ' Skips past the whole run; a lone entry for its order is never prefixed.
                        i += Matches.Count
                    End If
                Else
                    i += 1
                End If
            End While

            For Each Item As CustomItem In Items
                sText = Item.DisplayText
                ' An entry is added only if the current text plus the entry plus one delimiter
                ' stays strictly under the limit; a rejected entry does not stop later, shorter
                ' ones. Example: limit 20 and a 2-character delimiter: a 15-character entry fits
                ' (0+15+2=17), a following 5-character one is skipped (15+5+2=22), and a
                ' 1-character one after it is added (15+1+2=18).
                If LengthLimit = 0 Or sb.Length + sText.Length + Delim.Length < LengthLimit Then
                    If sb.Length > 0 Then
                        sb.Append(Delim)
                        sb.Append(sText)
                    Else
                        sb.Append(sText)
                    End If
                End If
            Next

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Returns the run of consecutive entries, starting at iStart, whose Order equals that of
        ''' the entry at iStart; for iStart inside the list, the run holds at least that entry. It
        ''' relies on Items being sorted. GetRange copies the references into a new list, so
        ''' prefixing the returned entries changes the entries in Items too.
        ''' </summary>
        Private Function FindAllMatchesByOrder(ByVal iStart As Integer) As List(Of CustomItem)
            Dim bMatch As Boolean
            Dim iEnd As Integer
            Dim RetList As New List(Of CustomItem)

            iEnd = iStart
            bMatch = True
            While iEnd < Items.Count AndAlso bMatch
                If Items(iStart).Order = Items(iEnd).Order Then
                    iEnd += 1
                Else
                    bMatch = False
                End If
            End While

            RetList = Items.GetRange(iStart, iEnd - iStart)
            Return RetList
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>
        ''' One entry of a custom description: its order position, its text, and the unit number
        ''' used for sorting and prefixing.
        ''' </summary>
        Public Class CustomItem
            Implements IComparable(Of CustomItem), IEquatable(Of CustomItem)

            Public Order As Integer
            Public DisplayText As String
            Public UnitIndex As Integer

            Public Sub New(ByVal iOrder As Integer, ByVal sDisplay As String, Optional ByVal iUnit As Integer = 1)
                Order = iOrder
                DisplayText = sDisplay
                UnitIndex = iUnit
            End Sub

            ''' <summary>
            ''' Rewrites the text as prefix, space, unit number, colon and space before the old
            ''' text; prefix "Loc", unit 3 and "Tint" give "Loc 3: Tint". Each call adds another
            ''' prefix.
            ''' </summary>
            Public Sub AddPrefix(ByVal sPrefix As String)
                DisplayText = sPrefix & " " & UnitIndex.ToString & ": " & DisplayText
            End Sub

            ''' <summary>
            ''' Compares only Order, ignoring text and unit.
            ''' </summary>
            Public Function OrderEquals(ByVal ci As CustomItem) As Boolean
                Return ci.Order = Order
            End Function

            ''' <summary>
            ''' Orders by Order first and by UnitIndex within equal orders; text plays no part, so
            ''' entries equal in both compare as 0 whatever their text.
            ''' </summary>
            Public Function CompareTo(ByVal other As CustomItem) As Integer Implements IComparable(Of CustomItem).CompareTo
                Dim iRet As Integer = 0
                If Order < other.Order Then
                    iRet = -1
                ElseIf Order > other.Order Then
                    iRet = 1
                ElseIf UnitIndex < other.UnitIndex Then
                    iRet = -1
                ElseIf UnitIndex > other.UnitIndex Then
                    iRet = 1
                Else
                    iRet = 0
                End If
                Return iRet
            End Function

            ''' <summary>
            ''' Equality uses Order and DisplayText but not UnitIndex, so the same text at the same
            ''' order in two units counts as equal, whereas CompareTo separates them by unit. other
            ''' must not be Nothing.
            ''' </summary>
            Public Overloads Function Equals(ByVal other As CustomItem) As Boolean Implements IEquatable(Of CustomItem).Equals
                Dim bRet As Boolean = False
                If other.Order = Order AndAlso other.DisplayText = DisplayText Then
                    bRet = True
                End If
                Return bRet
            End Function
        End Class
    End Class


#End Region

#Region "  CLASS:  clsDescriptionGroup "
    '************************************************************************************************************
    Class clsDescriptionGroup
        ''' <summary>
        ''' Settings for one group of a description; the constructor reads the overall-table flags,
        ''' and callers set the rest.
        ''' </summary>
        Public HeaderDisplayName As String
        Public HeaderBackEndName As String
        Public ShowHeaderName As Boolean = True
        ''' <summary>
        ''' Sub-descriptions listed in the group, alongside a second store of them keyed by string.
        ''' </summary>
        Public SubDescList As New List(Of clsSubDescription)
        Public SubStringUniqueList As New Dictionary(Of String, clsSubDescription)
        Public LocationPrefix As String = SEGMENT_PREFIX_DEFAULT
        Public ShowLocationPrefix As Boolean = True
        Public ShowPrefixOnSingleEntry As Boolean = False
        Public AddToLineItemShortDescription As Boolean = True
        Public Order As Integer
        Public FormattedGroupDescription As String
        Public RemoveDuplicates As Boolean = True
        Public SplitLines As Boolean = False
        Public QuestionOrderAsShown As Boolean = False

        ''' <summary>
        ''' Reads four flags from the overall attribute table, going through
        ''' BaseClass.Desc_LookupAttribute when a base class is given and straight to
        ''' LookupAttribute otherwise. The flags parse differently: ShowPrefixOnSingleEntry changes
        ''' only for "True" or "False", ShowHeaderName stays on unless the value is "FALSE" in any
        ''' case, and SplitLines and QuestionOrderAsShown turn on only for "TRUE" in any case.
        ''' </summary>
        Public Sub New(ByVal SourceCommon As MIREVELCommon, ByVal AttrOverallTable As String, ByVal BaseClass As NonCS_Description)
            Dim sTemp As String = Nothing

            'Get the overall setting regarding printing location prefixes for all groups with one entry:
            If BaseClass IsNot Nothing Then
                sTemp = BaseClass.Desc_LookupAttribute(SourceCommon, "ShowPrefixOnSingleEntry", "N/A", "N/A", AttrOverallTable)
            Else
                sTemp = SourceCommon.LookupAttribute(AttrOverallTable, "ShowPrefixOnSingleEntry", "N/A", "N/A")
            End If

            ' Any other non-empty text leaves the default False in place.
            If Len(sTemp) > 0 Then
                If sTemp = "True" Then
                    ShowPrefixOnSingleEntry = True
                ElseIf sTemp = "False" Then
                    ShowPrefixOnSingleEntry = False
                End If
            End If


            'Set the flag whether or not the Section Header Descriptions are added to the Full Description string:
            sTemp = Nothing
            If BaseClass IsNot Nothing Then
                sTemp = BaseClass.Desc_LookupAttribute(SourceCommon, "ShowHeaderNames", "N/A", "N/A", AttrOverallTable)
            Else
                sTemp = SourceCommon.LookupAttribute(AttrOverallTable, "ShowHeaderNames", "N/A", "N/A")
            End If
            ShowHeaderName = (sTemp.Trim.ToUpper <> "FALSE")


            'Set flag for how lines and sections are delimited - lines (TRUE) or spaces (FALSE default)
            If BaseClass IsNot Nothing Then
                sTemp = BaseClass.Desc_LookupAttribute(SourceCommon, "AllEndLines", "N/A", "N/A", AttrOverallTable)
            Else
                sTemp = SourceCommon.LookupAttribute(AttrOverallTable, "AllEndLines", "N/A", "N/A")
            End If
            SplitLines = (sTemp.Trim.ToUpper = "TRUE")

            'Flag for whether or not to order answers in normal ascending order or as displayed in the option list.
            If BaseClass IsNot Nothing Then
                sTemp = BaseClass.Desc_LookupAttribute(SourceCommon, "QuestionOrderAsShown", "N/A", "N/A", AttrOverallTable)
            Else
                sTemp = SourceCommon.LookupAttribute(AttrOverallTable, "QuestionOrderAsShown", "N/A", "N/A")
            End If
            QuestionOrderAsShown = (sTemp.Trim.ToUpper = "TRUE")
        End Sub

        Public Sub New(ByVal SourceCommon As MIREVELCommon)
            Me.New(SourceCommon, "12", Nothing)         'Defaults to problem table 12
        End Sub

        Public Sub New(ByVal SourceCommon As MIREVELCommon, ByVal AttrOverallTable As String)
            Me.New(SourceCommon, AttrOverallTable, Nothing)
        End Sub
    End Class


    ''' <summary>
    ''' Holds one piece of text with its location and identifiers; it has no behavior of its own.
    ''' </summary>
    Class clsSubDescription
        Public Desc As String
        Public Location As Location
        Public ID As String
        Public Unique_IDs As String
    End Class

    ''' <summary>
    ''' Compares description groups by Order alone, in the direction chosen when the comparer is
    ''' created.
    ''' </summary>
    Class SortDescGroupByOrder
        Implements IComparer(Of clsDescriptionGroup)

        Private _eSortOrder As eSortOrder

        Public Sub New(ByVal SortOrder As eSortOrder)
            _eSortOrder = SortOrder
        End Sub

        Public Function Compare(ByVal x As clsDescriptionGroup, _
                                ByVal y As clsDescriptionGroup) As Integer _
                                Implements IComparer(Of clsDescriptionGroup).Compare

            ' Equal orders compare as equal in either direction, so sorting with this comparer
            ' does not keep groups with the same order in any set sequence.
            If x.Order = y.Order Then
                Return 0

            Else
                ' An eSortOrder value other than Ascending or Descending matches no case, and the
                ' function returns the Integer default of 0, treating every such pair as equal.
                Select Case _eSortOrder
                    Case eSortOrder.Ascending
                        If x.Order < y.Order Then
                            Return -1

                        Else
                            Return 1
                        End If

                    Case eSortOrder.Descending
                        If x.Order < y.Order Then
                            Return 1

                        Else
                            Return -1
                        End If
                End Select
            End If
        End Function
    End Class
#End Region

#Region "PRIVATE CONSTRUCTS"

    Protected Class SubUnitInformation
        ''' <summary>
        ''' Counters keyed first by sub-unit type and then by sub-unit name.
        ''' </summary>
        Private m_SubunitIndex As New Dictionary(Of SubUnitTypes, Dictionary(Of String, Integer))

        ''' <summary>
        ''' Reading a type and name that were never set stores 1 for them and returns 1, so every
        ''' read leaves an entry behind. Example: the first read of (type T, "A") gives 1; after
        ''' setting it to 3, the next read gives 3.
        ''' </summary>
        Default Public Property SubunitIndex(ByVal SubunitType As SubUnitTypes, ByVal SubunitName As String) As Integer
            Get
                If m_SubunitIndex.ContainsKey(SubunitType) Then
                    If m_SubunitIndex(SubunitType).ContainsKey(SubunitName) Then
                        Return m_SubunitIndex(SubunitType)(SubunitName)
                    Else
                        SubunitIndex(SubunitType, SubunitName) = 1
                        Return m_SubunitIndex(SubunitType)(SubunitName)
                    End If
                Else
                    SubunitIndex(SubunitType, SubunitName) = 1
                    Return m_SubunitIndex(SubunitType)(SubunitName)
                End If
            End Get
            Set(ByVal Value As Integer)
                ' Creates the inner dictionary for a new type on its first set, then adds or
                ' overwrites the name's value.
                If m_SubunitIndex.ContainsKey(SubunitType) Then
                    If m_SubunitIndex(SubunitType).ContainsKey(SubunitName) Then
                        m_SubunitIndex(SubunitType)(SubunitName) = Value
                    Else
                        m_SubunitIndex(SubunitType).Add(SubunitName, Value)
                    End If
                Else
                    Dim NewSubunitIndexDict As New Dictionary(Of String, Integer)
                    NewSubunitIndexDict.Add(SubunitName, Value)
                    m_SubunitIndex.Add(SubunitType, NewSubunitIndexDict)
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Pairs a unit type name with a display order number.
    ''' </summary>
    Public Class UnitTypeDisplayOrder
        Private mUnitType As String
        Private mOrder As Integer

        Public Property UnitType() As String
            Get
                Return mUnitType
            End Get
            Set(ByVal Value As String)
                mUnitType = Value
            End Set
        End Property

        Public Property DisplayOrder() As Integer
            Get
                Return mOrder
            End Get
            Set(ByVal Value As Integer)
                mOrder = Value
            End Set
        End Property

        Public Sub New(ByVal UnitTypeName As String, ByVal UnitTypeDisplayOrder As Integer)
            'constructor
            mUnitType = UnitTypeName
            mOrder = UnitTypeDisplayOrder
        End Sub

    End Class

    ''' <summary>
    ''' Typed list of UnitTypeDisplayOrder built on CollectionBase; Item casts each stored object
    ''' back, and an index outside the list throws from the underlying list.
    ''' </summary>
    Public Class UnitTypeDisplayOrderCollection
        Inherits CollectionBase

        Public Overridable ReadOnly Property Item(ByVal index As Integer) As UnitTypeDisplayOrder
            Get
                Return CType(List(index), UnitTypeDisplayOrder)
            End Get
        End Property

        Public Sub Add(ByVal UnitTypeDispOrder As UnitTypeDisplayOrder)
            List.Add(UnitTypeDispOrder)
        End Sub
    End Class

    Partial Public Class DescriptionGroup
        Implements IComparable(Of DescriptionGroup)

        Private mHeaderName As String
        ''' <summary>
        ''' Text inserted between pieces added by AddToDesc; the constructor defaults it to empty,
        ''' which joins pieces with nothing between them.
        ''' </summary>
        Private mOptionDelimiter As String
        Private mUnitIndex As String
        Private mUnitIndexKey As String
        Private mOrgUnitIndex As String
        ''' <summary>
        ''' Builder holding the group's text; the constructor creates it, and the Description setter
        ''' replaces it.
        ''' </summary>
        Private mDescription As StringBuilder
        Private mOrder As Integer
        Private mTeir As Integer
        Private mUnitType As String
        ''' <summary>
        ''' Group linked through AssociatedDescGroup; nothing in this class sets it, so it stays
        ''' Nothing until a caller does.
        ''' </summary>
        Private mParentDescGroup As DescriptionGroup
        Private mUniqueID As Integer
        Private mSortOrder As SortOrderEnum
        Private mGroupCommonDesc As Boolean
        Private mUniqueUnitIndex As Integer

        Public Property HeaderName() As String
            Get
                Return mHeaderName
            End Get
            Set(ByVal Value As String)
                mHeaderName = Value
            End Set
        End Property

        Public Property OptionDelimiter() As String
            Get
                Return mOptionDelimiter
            End Get
            Set(ByVal Value As String)
                mOptionDelimiter = Value
            End Set
        End Property

        ''' <summary>
        ''' Reading returns the current text; setting discards everything appended so far and starts
        ''' over from the given value.
        ''' </summary>
        Public Property Description() As String
            Get
                Return mDescription.ToString
            End Get
            Set(ByVal Value As String)
                mDescription = New StringBuilder
                mDescription.Append(Value)
            End Set
        End Property

        Public Property Order() As Integer
            Get
                Return mOrder
            End Get
            Set(ByVal Value As Integer)
                mOrder = Value
            End Set
        End Property

        Public Property Teir() As Integer
            Get
                Return mTeir
            End Get
            Set(ByVal Value As Integer)
                mTeir = Value
            End Set
        End Property

        Public Property UnitType() As String
            Get
                Return mUnitType
            End Get
            Set(ByVal Value As String)
                mUnitType = Value
            End Set
        End Property

        Public Property UnitIndex() As String
            Get
                Return mUnitIndex
            End Get
            Set(ByVal Value As String)
                mUnitIndex = Value
            End Set
        End Property

        Public Property UnitIndexKey() As String
            Get
                Return mUnitIndexKey
            End Get
            Set(ByVal Value As String)
                mUnitIndexKey = Value
            End Set
        End Property

        Public Property OrginalUnitIndex() As String
            Get
                Return mOrgUnitIndex
            End Get
            Set(ByVal Value As String)
                mOrgUnitIndex = Value
            End Set
        End Property

        Public Property AssociatedDescGroup() As DescriptionGroup
            Get
                Return mParentDescGroup
            End Get
            Set(ByVal Value As DescriptionGroup)
                mParentDescGroup = Value
            End Set
        End Property

        Public Property UniqueID() As Integer
            Get
                Return mUniqueID
            End Get
            Set(ByVal Value As Integer)
                mUniqueID = Value
            End Set
        End Property

        Public Property SortOrder() As SortOrderEnum
            Get
                Return mSortOrder
            End Get
            Set(ByVal Value As SortOrderEnum)
                mSortOrder = Value
            End Set
        End Property

        Public Property GroupCommonDescriptions() As Boolean
            Get
                Return mGroupCommonDesc
            End Get
            Set(ByVal value As Boolean)
                mGroupCommonDesc = value
            End Set
        End Property

        Public Property UniqueUnitIndex() As Integer
            Get
                Return mUniqueUnitIndex
            End Get
            Set(ByVal value As Integer)
                mUniqueUnitIndex = value
            End Set
        End Property


        ''' <summary>
        ''' Sets identity and ordering fields and starts with an empty description, so AddToDesc can
        ''' append straight away; the delimiter defaults to an empty string.
        ''' </summary>
        Public Sub New(ByVal sUnitIndex As String, ByVal sUnitType As String, ByVal iOrder As Integer, ByVal sHeaderName As String, Optional ByVal sOptionDelimiter As String = "")
            mUnitIndex = sUnitIndex
            mUnitType = sUnitType
            mOrder = iOrder

            mHeaderName = sHeaderName
            mOptionDelimiter = sOptionDelimiter

            mDescription = New StringBuilder
        End Sub

        ''' <summary>
        ''' Appends value, putting OptionDelimiter before it only when text already exists; with
        ''' delimiter ", ", adding "A", "B" and "C" gives "A, B, C". Setting Description resets the
        ''' builder, so later calls continue from that text.
        ''' </summary>
        Public Sub AddToDesc(ByVal value As String)
            If mDescription.Length = 0 Then
                'if the current description is zero length then we do not add the
                'options delimiter on the front of the description text
                '
                'example: "BODY VEE" instead of " VEE"
                mDescription.Append(value)

            Else
                mDescription.Append(mOptionDelimiter)
                mDescription.Append(value)
            End If
        End Sub

    End Class

#End Region

End Class
