' Turns a flat collection of description groups into indented, line-wrapped multi-line text, and
' holds two helper types for the same owner: a performance-rating aggregate and an EDI
' question/answer item. Groups enter DescriptionGroupList through AddDescriptionGroup, which
' stamps each one with the list's sort direction and grouping flag, computes its index key and
' per-parent sequence number, and in grouping mode merges it into an existing group with the same
' unit type and text. Reading Description rebuilds the text each time: UpdateDescription picks
' tiers and sort direction, and BuildDescription lays out headers, wrapped text and, recursively,
' child units. Struct_PerformaceRatings uses MaxValue/MinValue as "not set" markers that survive
' combination and become empty strings on output. EDIItem derives lookup keys and lets explicit
' EDI overrides replace or blank out the question, answer and visibility.
Partial Public Class NonCS_Description
    Inherits WeltaRia.VSAPKLibrary

#Region " Public Classes "

#Region " DescriptionGroup List Classes "
    Partial Public Class DescriptionGroup
        Implements IComparable(Of DescriptionGroup)

#Region " IComparable Interface "

        ''' <summary>
        ''' Two modes, chosen by the grouping flag and sort direction stored on this instance.
        ''' Ungrouped, both sides become text such as "Door #2-1" and are compared as strings, so
        ''' "Door #10-1" sorts before "Door #2-1". Grouped, Order is compared first and UnitIndex
        ''' only breaks ties. Descending swaps the operands rather than negating the result. If the
        ''' sort direction matches neither case, Result is never assigned and 0 is returned.
        ''' </summary>
        Public Function CompareTo(ByVal other As DescriptionGroup) As Integer Implements System.IComparable(Of DescriptionGroup).CompareTo
            Dim ImpResult As Integer
            Dim Result As Integer
            Dim OrigionalA As String
            Dim OrigionalB As String
            Dim sb As New System.Text.StringBuilder

            ' In this mode UnitType, UnitIndex and Order are folded into one string, so the unit
            ' type dominates the order and numbers compare as text.
            If mGroupCommonDesc = False Then
                'Compare UnitType and UnitIndex and Order
                sb.Append(Me.UnitType.ToString)
                sb.Append(" #")
                sb.Append(Me.UnitIndex)
                sb.Append("-")
                sb.Append(Me.Order)
                OrigionalA = sb.ToString
                sb = New System.Text.StringBuilder
                sb.Append(other.UnitType.ToString)
                sb.Append(" #")
                sb.Append(other.UnitIndex)
                sb.Append("-")
                sb.Append(other.Order)
                OrigionalB = sb.ToString
                Select Case Me.mSortOrder
                    Case SortOrderEnum.Ascending
                        Return OrigionalA.CompareTo(OrigionalB)
                    Case SortOrderEnum.Descending
                        Return OrigionalB.CompareTo(OrigionalA)
                End Select
            Else
                'Sort By Order and UnitIndex
                Select Case Me.mSortOrder
                    ' In grouped mode UnitIndex holds the merged key text built by the list (for
                    ' example "1, 2"), so the tie-break is a string comparison.
                    Case SortOrderEnum.Ascending
                        ImpResult = Me.Order.CompareTo(other.Order)
                        If ImpResult <> 0 Then
                            Return ImpResult
                        End If
                        Return Me.UnitIndex.CompareTo(other.UnitIndex)
                    Case SortOrderEnum.Descending
                        ImpResult = other.Order.CompareTo(Me.Order)
                        If ImpResult <> 0 Then
                            Return ImpResult
                        End If
                        Return other.UnitIndex.CompareTo(Me.UnitIndex)
                End Select
            End If

            Return Result
        End Function

#End Region
    End Class

    ''' <summary>
    ''' Keeps DescriptionGroup items in a non-generic CollectionBase and renders them as text; only
    ''' AddDescriptionGroup puts items into the list, so every entry has a UniqueID, an index key
    ''' and a unique unit index.
    ''' </summary>
    Public Class DescriptionGroupList
        Inherits System.Collections.CollectionBase

        ''' <summary>
        ''' Rebuilt from empty on each read of Description; it holds no state between reads.
        ''' </summary>
        Private mDescription As System.Text.StringBuilder
        ''' <summary>
        ''' When True, groups with the same unit type and description text are merged at add time.
        ''' Changing it later does not restamp or remerge groups already added.
        ''' </summary>
        Private mGroupCommonDesc As Boolean
        ''' <summary>
        ''' Next UniqueID to hand out; it only increases, so IDs stay distinct even though merged
        ''' groups never take one.
        ''' </summary>
        Private mCounter As Integer
        ''' <summary>
        ''' Target characters per wrapped description line, 35 by default; see
        ''' ApplyDescriptionLength for the 1.15 tolerance.
        ''' </summary>
        Private mDescLength As Integer
        ''' <summary>
        ''' One indent step, three spaces by default; BuildDescription repeats it once per indent
        ''' level.
        ''' </summary>
        Private mIndent As String
        ''' <summary>
        ''' Copied into every item, because each item's CompareTo reads its own copy rather than the
        ''' list's.
        ''' </summary>
        Private mSortOrder As SortOrderEnum

#Region " Public Properites "
        ''' <summary>
        ''' The whole text is regenerated on every read, so repeated reads cost a full rebuild; an
        ''' empty list yields an empty string.
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                UpdateDescription()
                Return mDescription.ToString
            End Get
        End Property
        Public Property GroupCommonDescriptions() As Boolean
            Get
                Return mGroupCommonDesc
            End Get
            Set(value As Boolean)
                mGroupCommonDesc = value
            End Set
        End Property
        Public Property DescriptionLength() As Integer
            Get
                Return mDescLength
            End Get
            Set(value As Integer)
                mDescLength = value
            End Set
        End Property
        ''' <summary>
        ''' Get reports the number of characters in one indent step; Set rebuilds the step as that
        ''' many spaces, and zero or a negative value gives no indentation.
        ''' </summary>
        Public Property IndentCharLength() As Integer
            Get
                Return mIndent.Length
            End Get
            Set(value As Integer)
                ApplyIndentLength(value)
            End Set
        End Property
        ''' <summary>
        ''' The setter also pushes the new direction into every stored item so later sorts of those
        ''' items agree with the list.
        ''' </summary>
        Public Property SortOrder() As SortOrderEnum
            Get
                Return mSortOrder
            End Get
            Set(value As SortOrderEnum)
                mSortOrder = value
                SetSortOrder()
            End Set
        End Property
        ''' <summary>
        ''' The cast throws if the underlying list holds anything other than a DescriptionGroup.
        ''' </summary>
        Default Public Overridable ReadOnly Property Item(ByVal index As Integer) As DescriptionGroup
            Get
                Return DirectCast(Me.List(index), DescriptionGroup)
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Defaults: not grouped, 35-character lines, three-space indent, ascending order.
        ''' </summary>
        Public Sub New(Optional ByVal GroupCommonDesc As Boolean = False)
            mGroupCommonDesc = GroupCommonDesc
            mDescription = New System.Text.StringBuilder
            mCounter = 0
            mDescLength = 35
            mIndent = "   "
            mSortOrder = SortOrderEnum.Ascending
        End Sub
        ''' <summary>
        ''' Null groups and groups with empty description text are silently ignored by
        ''' AddDescriptionGroup.
        ''' </summary>
        Public Sub Add(ByVal DescGroup As DescriptionGroup)
            AddDescriptionGroup(DescGroup)
        End Sub
        ''' <summary>
        ''' A null or empty list is ignored; each element goes through the same stamping and merging
        ''' as Add, in list order.
        ''' </summary>
        Public Sub AddRange(ByVal DescList As System.Collections.Generic.List(Of DescriptionGroup))
            Dim DescGroup As DescriptionGroup

            If Not DescList Is Nothing AndAlso DescList.Count > 0 Then
                For Each DescGroup In DescList
                    AddDescriptionGroup(DescGroup)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Same as the generic overload but walks the other collection's enumerator; items are
        ''' shared, not copied, and AddDescriptionGroup mutates them (UnitIndex, UniqueID,
        ''' SortOrder), so the source list sees those changes.
        ''' </summary>
        Public Sub AddRange(ByVal DescList As DescriptionGroupList)
            Dim DescGroup As DescriptionGroup
            Dim objEnum As System.Collections.IEnumerator

            If Not DescList Is Nothing AndAlso DescList.Count > 0 Then
                objEnum = DescList.GetEnumerator
                While objEnum.MoveNext
                    DescGroup = DirectCast(objEnum.Current, DescriptionGroup)
                    AddDescriptionGroup(DescGroup)
                End While
            End If
        End Sub
        ''' <summary>
        ''' Chooses which groups start output and how child content is reached. Ascending ungrouped
        ''' starts from tier-1 groups that have no parent and recurses into sub-descriptions and
        ''' sub-units. Descending ungrouped takes every tier-1 group, shows a unit header only when
        ''' the unit changes and skips sub-descriptions. Grouped mode prints tier after tier,
        ''' indented by Teir - 1 levels, with recursion into sub-descriptions and sub-units turned
        ''' off because each tier is listed on its own.
        ''' </summary>
        Private Sub UpdateDescription()
            Dim ExcludeFirstDelimeter As Boolean = True
            Dim ApplyDelimeter As Boolean = True
            Dim DGT As System.Collections.Generic.List(Of DescriptionGroup)
            Dim i, teir, si As Integer

            mDescription = New System.Text.StringBuilder
            If ValidList() = False Then Exit Sub
            Select Case mGroupCommonDesc
                Case False
                    Select Case mSortOrder
                        Case SortOrderEnum.Ascending
                            ' Each root gets its own header (DisplaySubUnitType True) and is
                            ' separated from the previous root by a line break.
                            DGT = Me.GetNonAssociatedDescGroupByTeir(1)
                            If Not DGT Is Nothing AndAlso DGT.Count > 0 Then
                                DGT.Sort()
                                For i = 0 To DGT.Count - 1
                                    If i > 0 Then
                                        mDescription.Append(vbNewLine)
                                    End If
                                    mDescription.Append(BuildDescription(DGT(i), True, 0))
                                Next
                            End If
                        Case SortOrderEnum.Descending
                            DGT = Me.GetDescGroupByTeir(1)
                            If Not DGT Is Nothing AndAlso DGT.Count > 0 Then
                                DGT.Sort()
                                For i = 0 To DGT.Count - 1
                                    If i > 0 Then
                                        ' Consecutive groups of the same unit are already adjacent
                                        ' after sorting; passing False hides the repeated
                                        ' "UnitType #n" header so their entries stack under one
                                        ' heading.
                                        If DGT(i).UnitType = DGT(i - 1).UnitType AndAlso DGT(i).UnitIndex = DGT(i - 1).UnitIndex Then
                                            ExcludeFirstDelimeter = False
                                        Else
                                            mDescription.Append(vbNewLine)
                                            ExcludeFirstDelimeter = True
                                        End If
                                    End If
                                    mDescription.Append(BuildDescription(DGT(i), ExcludeFirstDelimeter, 0, True))
                                Next
                            End If
                    End Select
                ' Tiers are walked 1, 2, 3 and so on until a tier has no items, so a gap in tier
                ' numbers ends output early.
                Case True
                    teir = 1
                    DGT = Me.GetDescGroupByTeir(teir)
                    Do While Not DGT Is Nothing AndAlso DGT.Count > 0
                        DGT.Sort()
                        For si = 0 To DGT.Count - 1
                            ' The very first item of all output gets no leading line break; every
                            ' later tier begins with one.
                            If si = 0 AndAlso teir = 1 Then
                                mDescription.Append(BuildDescription(DGT(si), True, DGT(si).Teir - 1, True, True))
                            ElseIf si = 0 Then
                                mDescription.Append(vbNewLine)
                                mDescription.Append(BuildDescription(DGT(si), True, DGT(si).Teir - 1, True, True))
                            ElseIf DGT(si).UnitType = DGT(si - 1).UnitType AndAlso DGT(si).UnitIndex = DGT(si - 1).UnitIndex Then
                                mDescription.Append(BuildDescription(DGT(si), False, DGT(si).Teir - 1, True, True))
                            Else
                                mDescription.Append(vbNewLine)
                                mDescription.Append(BuildDescription(DGT(si), True, DGT(si).Teir - 1, True, True))
                            End If
                        Next
                        teir += 1
                        DGT = Me.GetDescGroupByTeir(teir)
                    Loop
            End Select
        End Sub
        ''' <summary>
        ''' Emits an optional "UnitType #UniqueUnitIndex" header, then HeaderName one step deeper
        ''' and the wrapped description two steps deeper, each on a new line. With Indent 1 and a
        ''' three-space step, the header sits at 3 spaces, the name at 6 and the text at 9. Optional
        ''' flags suppress sibling sub-descriptions and child units; child units recurse with the
        ''' same layout rules.
        ''' </summary>
        Private Function BuildDescription(ByVal DescGroup As DescriptionGroup, ByVal DisplaySubUnitType As Boolean, ByVal Indent As Integer, Optional ByVal SkipSubDesc As Boolean = False, Optional ByVal SkipSubUnitDesc As Boolean = False) As String
            Dim sb As New System.Text.StringBuilder
            Dim Indentsb As System.Text.StringBuilder
            Dim LineIndent As String = ""
            Dim LineWithPrefix As String = ""
            Dim LineWithAlign As String = ""
            Dim i, j As Integer
            Dim SubIndent As Integer
            Dim DGL As List(Of DescriptionGroup)
            Dim sublist As List(Of DescriptionGroup)

            ' A negative Indent leaves all three prefixes empty, so no line breaks are inserted
            ' and the parts run together on one line.
            If Indent >= 0 Then
                Indentsb = New System.Text.StringBuilder
                Indentsb.Append(LineIndent)
                For i = 1 To Indent
                    Indentsb.Append(mIndent)
                Next
                LineIndent = Indentsb.ToString
                LineWithPrefix = vbNewLine + Indentsb.ToString + mIndent
                LineWithAlign = LineWithPrefix + mIndent
            End If
            ' The header uses UniqueUnitIndex (the per-parent sequence number) rather than
            ' UnitIndex, which in grouped mode holds merged key text.
            If DisplaySubUnitType Then
                sb.Append(LineIndent)
                sb.Append(DescGroup.UnitType)
                sb.Append(" #")
                sb.Append(DescGroup.UniqueUnitIndex)
            End If
            sb.Append(LineWithPrefix)
            sb.Append(DescGroup.HeaderName)
            sb.Append(LineWithAlign)
            sb.Append(ApplyDescriptionLength(DescGroup, LineWithAlign))

            ' Sibling entries of the same unit and tier attached to this group are printed at the
            ' same depth as this group's own name and text.
            If SkipSubDesc = False Then
                DGL = GetSubDesc(DescGroup)
                If Not DGL Is Nothing AndAlso DGL.Count > 0 Then
                    DGL.Sort()
                    For i = 0 To DGL.Count - 1
                        sb.Append(LineWithPrefix)
                        sb.Append(DGL(i).HeaderName)
                        sb.Append(LineWithAlign)
                        sb.Append(ApplyDescriptionLength(DGL(i), LineWithAlign))
                    Next
                End If
            End If

            ' Child units live one tier down. A child of the same unit type (other than
            ' "StileRailContainer") stays at the parent's indent without its own header. A child
            ' continuing the previous child's unit goes one level deeper without a header. Any
            ' other child starts a new line with its own header one level deeper.
            If SkipSubUnitDesc = False Then
                sublist = GetSubUnitDesc(DescGroup.Teir + 1, DescGroup)
                If Not sublist Is Nothing AndAlso sublist.Count > 0 Then
                    sublist.Sort()
                    Dim samehirachy As Boolean = True
                    For j = 0 To sublist.Count - 1
                        If sublist.Item(j).UnitType = DescGroup.UnitType AndAlso sublist.Item(j).UnitType <> "StileRailContainer" Then
                            'Sub Units of the same type share the same Heirachy as the Parent Unit
                            SubIndent = Indent
                            samehirachy = False
                        ElseIf j > 0 AndAlso sublist.Item(j).UnitType = sublist.Item(j - 1).UnitType AndAlso sublist.Item(j).UnitIndex = sublist.Item(j - 1).UnitIndex Then
                            SubIndent = Indent + 1
                            samehirachy = False
                        Else
                            SubIndent = Indent + 1
                            samehirachy = True
                            sb.Append(vbNewLine)
                        End If
                        sb.Append(BuildDescription(sublist.Item(j), samehirachy, SubIndent))
                    Next
                End If
            End If

            Return sb.ToString
        End Function
        ''' <summary>
        ''' Finds groups on the same tier and the same unit as the parent, excluding the parent
        ''' itself, whose AssociatedDescGroup has the parent's UniqueID. The result is a new list,
        ''' empty when nothing matches.
        ''' </summary>
        Private Function GetSubDesc(ByVal ParentDescGroup As DescriptionGroup) As List(Of DescriptionGroup)
            Dim rtn As New List(Of DescriptionGroup)
            Dim i As Integer

            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 Then
                For i = 0 To Me.List.Count - 1
                    If Me.Item(i).Teir = ParentDescGroup.Teir AndAlso _
                            Me.Item(i).UniqueID <> ParentDescGroup.UniqueID AndAlso _
                            Me.Item(i).UnitType = ParentDescGroup.UnitType AndAlso _
                            Me.Item(i).UnitIndex = ParentDescGroup.UnitIndex AndAlso _
                            Not Me.Item(i).AssociatedDescGroup Is Nothing AndAlso _
                            Me.Item(i).AssociatedDescGroup.UniqueID = ParentDescGroup.UniqueID Then

                        rtn.Add(Me.Item(i))
                    End If
                Next

            End If

            Return rtn
        End Function
        ''' <summary>
        ''' Collects every group on the given tier whose associated group has the parent's UniqueID,
        ''' whatever its unit type. BuildDescription passes the parent's tier plus one.
        ''' </summary>
        Private Function GetSubUnitDesc(ByVal Teir As Integer, ByVal ParentDescGroup As DescriptionGroup) As List(Of DescriptionGroup)
            Dim rtn As New List(Of DescriptionGroup)
            Dim i As Integer

            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 Then
                For i = 0 To Me.List.Count - 1
                    If Me.Item(i).Teir = Teir AndAlso _
                            Not Me.Item(i).AssociatedDescGroup Is Nothing AndAlso _
                            Me.Item(i).AssociatedDescGroup.UniqueID = ParentDescGroup.UniqueID Then

                        rtn.Add(Me.Item(i))
                    End If
                Next

            End If

            Return rtn
        End Function
        ''' <summary>
        ''' With no parent argument it returns every group on the tier. With a parent it keeps only
        ''' other groups on that tier with the parent's UnitType and UnitIndex. The result is always
        ''' a new list, empty when the collection is empty.
        ''' </summary>
        Private Function GetDescGroupByTeir(ByVal Teir As Integer, Optional ByVal ParentDescGroup As DescriptionGroup = Nothing) As List(Of DescriptionGroup)
            Dim correctUnitType As Boolean = True
            Dim ExcludeParent As Boolean
            Dim rtn As New System.Collections.Generic.List(Of DescriptionGroup)
            Dim i As Integer

            ExcludeParent = False
            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 Then
                If Not ParentDescGroup Is Nothing Then
                    ExcludeParent = True
                End If
                For i = 0 To Me.List.Count - 1
                    If Me.Item(i).Teir = Teir Then
                        If ExcludeParent = False Then
                            rtn.Add(Me.Item(i))
                        ElseIf ExcludeParent = (Not correctUnitType) Then
                            Continue For
                        ElseIf Me.Item(i).UniqueID <> ParentDescGroup.UniqueID AndAlso _
                                Me.Item(i).UnitType = ParentDescGroup.UnitType AndAlso _
                                Me.Item(i).UnitIndex = ParentDescGroup.UnitIndex Then
                            rtn.Add(Me.Item(i))
                        End If
                    End If
                Next

            End If

            Return rtn
        End Function
        ''' <summary>
        ''' Returns every group, on any tier, whose associated group has the given group's UniqueID;
        ''' a null argument or an empty collection gives an empty list.
        ''' </summary>
        Private Function GetAssociatedDescGroups(ByVal DescGroup As DescriptionGroup) As List(Of DescriptionGroup)
            Dim rtn As New System.Collections.Generic.List(Of DescriptionGroup)
            Dim i As Integer

            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 AndAlso Not DescGroup Is Nothing Then
                For i = 0 To Me.List.Count - 1
                    If Not Me.Item(i).AssociatedDescGroup Is Nothing AndAlso _
                            Me.Item(i).AssociatedDescGroup.UniqueID = DescGroup.UniqueID Then

                        rtn.Add(Me.Item(i))
                    End If
                Next
            End If

            Return rtn
        End Function
        ''' <summary>
        ''' Returns Nothing, not an empty list, when the collection is empty, so callers check for
        ''' both.
        ''' </summary>
        Private Function GetNonAssociatedDescGroupByTeir(ByVal Teir As Integer) As List(Of DescriptionGroup)
            Dim rtn As New List(Of DescriptionGroup)
            Dim i As Integer

            If ValidList() = False Then Return Nothing

            For i = 0 To Me.List.Count - 1
                If Me.Item(i).Teir = Teir AndAlso Me.Item(i).AssociatedDescGroup Is Nothing Then
                    rtn.Add(Me.Item(i))
                End If
            Next

            Return rtn
        End Function
        ''' <summary>
        ''' Returns the groups that have no associated group, across all tiers.
        ''' </summary>
        Private Function GetNonAssociatedDescGroups() As List(Of DescriptionGroup)
            Dim rtn As New List(Of DescriptionGroup)
            Dim i As Integer

            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 Then
                For i = 0 To Me.List.Count - 1
                    If Me.Item(i).AssociatedDescGroup Is Nothing Then
                        rtn.Add(Me.Item(i))
                    End If
                Next
            End If

            Return rtn
        End Function

        ''' <summary>
        ''' True only when the collection holds at least one item; otherwise the function's default
        ''' value of False is returned.
        ''' </summary>
        Private Function ValidList() As Boolean

            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 Then
                ValidList = True
            End If

        End Function
        ''' <summary>
        ''' Builds the indent step as value spaces; it is called from the IndentCharLength setter.
        ''' </summary>
        Private Sub ApplyIndentLength(ByVal value As Integer)
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer

            sb.Append("")
            If Not IsNothing(value) AndAlso value > 0 Then
                For i = 1 To value
                    sb.Append(" ")
                Next
            End If

            mIndent = sb.ToString
        End Sub
        ''' <summary>
        ''' Wraps only when the text is more than 1.15 times mDescLength; with the default 35, a
        ''' 40-character text (40/35 ≈ 1.14) stays whole and a 41-character one is wrapped. The text
        ''' is split on the group's OptionDelimiter, and piece lengths are summed without counting
        ''' delimiters. When the running total passes the limit and the line already holds text,
        ''' LineIndent (a line break plus indent) replaces the delimiter and the count restarts at
        ''' that piece. Pieces of 20, 10 and 10 characters give "a,b" then a new line with "c". Text
        ''' without the delimiter is returned unwrapped however long it is.
        ''' </summary>
        Private Function ApplyDescriptionLength(ByVal Desc As DescriptionGroup, ByVal LineIndent As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim TotalLength As Integer = 0

            If Desc.Description.Length / mDescLength > 1.15 Then
                'First look for DOD's Delimeter
                Dim delimeter As String = Desc.OptionDelimiter
                Dim i As Integer

                'If DODs delimeter is there
                If Desc.Description.IndexOf(delimeter) >= 0 Then
                    'Create a array of words by the deliniator
                    Dim s() As String = Split(Desc.Description, delimeter)
                    ' A single piece longer than the limit is never broken; it only forces a break
                    ' before the next piece.
                    For i = 0 To UBound(s)
                        'Is currently selected word + total length of the current line > maxdesclength
                        TotalLength += s(i).Length
                        If TotalLength > mDescLength AndAlso sb.Length > 0 Then
                            TotalLength = s(i).Length
                            'add a line return and a indent
                            sb.Append(LineIndent)
                        ElseIf sb.Length > 0 Then
                            sb.Append(delimeter)
                        End If
                        sb.Append(s(i))
                    Next
                Else
                    sb.Append(Desc.Description)
                End If
            Else
                sb.Append(Desc.Description)
            End If

            Return sb.ToString

        End Function
        ''' <summary>
        ''' Order matters. OrginalUnitIndex is saved first because grouped mode overwrites
        ''' UnitIndex. The sort direction and grouping flag are copied so CompareTo works per item.
        ''' The index key and unique unit index are computed before the group is added, so the group
        ''' does not count itself.
        ''' </summary>
        Private Sub AddDescriptionGroup(ByVal DescGroup As DescriptionGroup)
            If Not DescGroup Is Nothing AndAlso DescGroup.Description.Length > 0 Then

                DescGroup.OrginalUnitIndex = DescGroup.UnitIndex
                DescGroup.SortOrder = mSortOrder
                DescGroup.GroupCommonDescriptions = mGroupCommonDesc
                SetUnitIndexKey(DescGroup)
                SetUniqueUnitIndex(DescGroup)
                ' Ungrouped, every accepted group is kept and given the next UniqueID.
                If mGroupCommonDesc = False Then
                    DescGroup.UniqueID = mCounter
                    mCounter += 1
                    Me.List.Add(DescGroup)
                Else
                    ' Grouped, a group whose unit type and description text match an existing one
                    ' is not stored: its key is appended to the survivor's UnitIndex. Two doors
                    ' with keys "1" and "2" become one entry with UnitIndex "1, 2". A first
                    ' occurrence has its UnitIndex replaced by its own key.
                    Dim Dscgrp As DescriptionGroup = FindMatchingDescriptionGroupNew(DescGroup)
                    If Not Dscgrp Is Nothing Then
                        With Dscgrp
                            .UnitIndex = .UnitIndex + ", " + DescGroup.UnitIndexKey
                        End With
                    Else
                        DescGroup.UniqueID = mCounter
                        DescGroup.UnitIndex = DescGroup.UnitIndexKey
                        mCounter += 1
                        Me.List.Add(DescGroup)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' With a parent on the incoming group, a match needs the same parent UniqueID, unit type
        ''' and description text. Without a parent, any stored group with the same unit type and
        ''' text matches, whatever its parent. Nothing is returned when there is no match.
        ''' </summary>
        Private Function FindMatchingDescriptionGroup(ByVal DescGroup As DescriptionGroup) As DescriptionGroup
            Dim Dg As DescriptionGroup = Nothing
            Dim objEnum As System.Collections.IEnumerator

            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 Then
                objEnum = Me.GetEnumerator
                While objEnum.MoveNext
                    Dg = DirectCast(objEnum.Current, DescriptionGroup)
                    If Not DescGroup.AssociatedDescGroup Is Nothing Then
                        If Not Dg.AssociatedDescGroup Is Nothing Then
                            If Dg.AssociatedDescGroup.UniqueID = DescGroup.AssociatedDescGroup.UniqueID AndAlso Dg.UnitType = DescGroup.UnitType AndAlso _
                                        Dg.Description = DescGroup.Description Then
                                FindMatchingDescriptionGroup = Dg
                                Exit Function
                            End If
                        End If
                    ElseIf Dg.UnitType = DescGroup.UnitType AndAlso Dg.Description = DescGroup.Description Then
                        Return Dg
                    End If
                End While
            End If
        End Function
        ''' <summary>
        ''' Matches on unit type and exact description text only, ignoring tier and parent, and
        ''' returns the first hit in list order or Nothing.
        ''' </summary>
        Private Function FindMatchingDescriptionGroupNew(ByVal DescGroup As DescriptionGroup) As DescriptionGroup
            Dim Dg As DescriptionGroup = Nothing
            Dim objEnum As System.Collections.IEnumerator
            Dim GroupedUnitIndex As String

            GroupedUnitIndex = GetGroupedUnitIndex(DescGroup)
            If Not Me.List Is Nothing AndAlso Me.List.Count > 0 Then
                objEnum = Me.GetEnumerator
                While objEnum.MoveNext
                    Dg = DirectCast(objEnum.Current, DescriptionGroup)
                    If Dg.UnitType = DescGroup.UnitType AndAlso _
                                Dg.Description = DescGroup.Description Then
                        Return Dg
                    End If
                End While
            End If
        End Function
        ''' <summary>
        ''' Called from the SortOrder setter; it does nothing on an empty list.
        ''' </summary>
        Private Sub SetSortOrder()
            Dim i As Integer

            If ValidList() = False Then Exit Sub
            For i = 0 To Me.List.Count - 1
                Me.Item(i).SortOrder = mSortOrder
            Next

        End Sub
        ''' <summary>
        ''' Builds UnitIndex followed by parent-chain segments and returns the result reversed
        ''' character by character, the same shape as SetUnitIndexKey but from the current
        ''' UnitIndex.
        ''' </summary>
        Private Function GetGroupedUnitIndex(ByVal descgroup As DescriptionGroup) As String
            Dim sb As New System.Text.StringBuilder

            If Not descgroup Is Nothing Then
                sb.Append(descgroup.UnitIndex)
                If Not descgroup.AssociatedDescGroup Is Nothing Then
                    sb.Append(BuildGroupedUnitIndexNew(descgroup.AssociatedDescGroup, descgroup))
                End If
            End If

            'Reverse the String
            Return ReverseString(sb.ToString)

        End Function
        ''' <summary>
        ''' Recurses up the AssociatedDescGroup chain, adding "-" plus UnitIndex for each ancestor
        ''' that passes the comparison with the group below it.
        ''' </summary>
        Private Function BuildGroupedUnitIndexNew(ByVal Descgroup As DescriptionGroup, ByVal PreviousDescGroup As DescriptionGroup) As String
            Dim sb As New System.Text.StringBuilder

            If Not Descgroup Is Nothing Then
                If Descgroup.UnitType <> PreviousDescGroup.UnitIndex Then
                    sb.Append("-")
                    sb.Append(Descgroup.UnitIndex)
                End If
                If Not Descgroup.AssociatedDescGroup Is Nothing Then
                    sb.Append(BuildGroupedUnitIndexNew(Descgroup.AssociatedDescGroup, Descgroup))
                End If
            End If

            Return sb.ToString()
        End Function
        ''' <summary>
        ''' Adds "-" plus UnitIndex for every ancestor in the chain with no filtering, so a group
        ''' with two ancestors of indexes 1 and 3 gives "-1-3".
        ''' </summary>
        Private Function BuildGroupedUnitIndex(ByVal Descgroup As DescriptionGroup) As String
            Dim sb As New System.Text.StringBuilder

            If Not Descgroup Is Nothing Then
                sb.Append("-")
                sb.Append(Descgroup.UnitIndex)
                If Not Descgroup.AssociatedDescGroup Is Nothing Then
                    sb.Append(BuildGroupedUnitIndex(Descgroup.AssociatedDescGroup))
                End If
            End If

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Reverses characters, not segments, so multi-digit numbers are reversed too: "12-3"
        ''' becomes "3-21". Null or empty input gives an empty string.
        ''' </summary>
        Public Function ReverseString(ByVal value As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim arr As Char()
            Dim i As Integer
            If Not value Is Nothing AndAlso value.Length > 0 Then
                arr = value.ToCharArray
                For i = arr.Length - 1 To 0 Step -1
                    sb.Append(arr(i))
                Next
            End If
            Return sb.ToString
        End Function
        ''' <summary>
        ''' The key is this group's original index followed by "-index" for each ancestor of a
        ''' different unit type, then reversed so the outermost ancestor comes first. An item with
        ''' index 2 under a parent of another type with index 1 builds "2-1" and is keyed "1-2".
        ''' </summary>
        Private Sub SetUnitIndexKey(ByVal DescGroup As DescriptionGroup)
            Dim sb As New System.Text.StringBuilder
            'Build a String that will be ReversedString
            sb.Append(DescGroup.OrginalUnitIndex)
            If Not DescGroup.AssociatedDescGroup Is Nothing Then
                sb.Append(BuildUnitIndexKey(DescGroup.AssociatedDescGroup, DescGroup))
            End If

            'Set the UnitIndexKey
            DescGroup.UnitIndexKey = ReverseString(sb.ToString)
        End Sub
        ''' <summary>
        ''' An ancestor of the same unit type as its child adds nothing, but the walk still
        ''' continues to its own parent, so higher ancestors of other types are still included.
        ''' </summary>
        Private Function BuildUnitIndexKey(ByVal DscGrp As DescriptionGroup, ByVal PrDscGrp As DescriptionGroup) As String
            Dim sb As New System.Text.StringBuilder

            If DscGrp.UnitType <> PrDscGrp.UnitType Then
                sb.Append("-")
                sb.Append(DscGrp.OrginalUnitIndex)
            End If
            If Not DscGrp.AssociatedDescGroup Is Nothing Then
                sb.Append(BuildUnitIndexKey(DscGrp.AssociatedDescGroup, DscGrp))
            End If
            Return sb.ToString
        End Function
        ''' <summary>
        ''' Numbers groups within a sibling set: same tier, the very same AssociatedDescGroup object
        ''' (reference identity, both Nothing counts as equal) and the same unit type. The new group
        ''' gets the highest existing number plus one: first sibling 1, after siblings numbered 1
        ''' and 2 it gets 3. In grouped mode this runs even for groups that are then merged away.
        ''' </summary>
        Private Sub SetUniqueUnitIndex(ByVal DescGroup As DescriptionGroup)
            Dim ExistingGroupUnits As New System.Collections.Generic.List(Of DescriptionGroup)
            Dim HighestIDIndex As Integer = 0
            Dim DscGrp As DescriptionGroup
            Dim objEnum As System.Collections.IEnumerator

            If Me.Count > 0 Then
                objEnum = Me.GetEnumerator
                While objEnum.MoveNext
                    DscGrp = DirectCast(objEnum.Current, DescriptionGroup)
                    If DscGrp.Teir = DescGroup.Teir AndAlso _
                            DscGrp.AssociatedDescGroup Is DescGroup.AssociatedDescGroup AndAlso _
                            DscGrp.UnitType = DescGroup.UnitType Then
                        ExistingGroupUnits.Add(DscGrp)
                    End If
                End While
            End If

            If Not ExistingGroupUnits Is Nothing AndAlso ExistingGroupUnits.Count > 0 Then
                For Each dscGrp In ExistingGroupUnits
                    If dscGrp.UniqueUnitIndex > HighestIDIndex Then
                        HighestIDIndex = dscGrp.UniqueUnitIndex
                    End If
                Next
            End If

            DescGroup.UniqueUnitIndex = HighestIDIndex + 1

        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Accumulates glass and pressure ratings where "not set" is held as Single.MaxValue (U-values,
    ''' VLT, SHG) or Single.MinValue (DP ratings), so combining never mistakes an unset value for a
    ''' real one.
    ''' </summary>
    Protected Class Struct_PerformaceRatings

        Public UValue As Single
        Public UValue2 As Single
        Public VLT As Single
        Public VLT2 As Single
        Public SHG As Single
        Public SHG2 As Single
        Public DPPos As Single
        Public DPNeg As Single

        ''' <summary>
        ''' Every field starts unset; a freshly built instance writes only empty strings in
        ''' ApplyToCommon.
        ''' </summary>
        Sub New()
            Me.UValue = [Single].MaxValue
            Me.UValue2 = [Single].MaxValue
            Me.VLT = [Single].MaxValue
            Me.VLT2 = [Single].MaxValue
            Me.SHG = [Single].MaxValue
            Me.SHG2 = [Single].MaxValue
            Me.DPPos = [Single].MinValue
            Me.DPNeg = [Single].MinValue
        End Sub

        ''' <summary>
        ''' Returns a new instance holding the larger U, VLT and SHG values and the smaller DP
        ''' values of the two. Because the unset markers are the extremes, an unset side always
        ''' wins: 0.30 and 0.35 give 0.35, but 0.30 with an unset value stays unset. Neither input
        ''' is changed.
        ''' </summary>
        Public Function GetOverallRatings(ByVal pr As Struct_PerformaceRatings) As Struct_PerformaceRatings
            Dim OverallPr As New Struct_PerformaceRatings

            OverallPr.UValue = Math.Max(Me.UValue, pr.UValue)
            OverallPr.UValue2 = Math.Max(Me.UValue2, pr.UValue2)
            OverallPr.VLT = Math.Max(Me.VLT, pr.VLT)
            OverallPr.VLT2 = Math.Max(Me.VLT2, pr.VLT2)
            OverallPr.SHG = Math.Max(Me.SHG, pr.SHG)
            OverallPr.SHG2 = Math.Max(Me.SHG2, pr.SHG2)
            OverallPr.DPPos = Math.Min(Me.DPPos, pr.DPPos)
            OverallPr.DPNeg = Math.Min(Me.DPNeg, pr.DPNeg)

            Return OverallPr
        End Function
        ''' <summary>
        ''' Writes each rating as text into the common object and an empty string for any value
        ''' still at its marker.
        ''' </summary>
        Public Sub ApplyToCommon(ByVal common As WeltaRia.MIREVELCommon)
            If UValue <> Single.MaxValue Then
                common.UValue = UValue.ToString
            Else
                common.UValue = ""
            End If
            If UValue2 <> Single.MaxValue Then
                common.UValue2 = UValue2.ToString
            Else
                common.UValue2 = ""
            End If
            If VLT <> Single.MaxValue Then
                common.VisibleLightTransmittance = VLT.ToString
            Else
                common.VisibleLightTransmittance = ""
            End If
            If VLT2 <> Single.MaxValue Then
                common.VisibleLightTransmittance2 = VLT2.ToString
            Else
                common.VisibleLightTransmittance2 = ""
            End If
            If SHG <> Single.MaxValue Then
                common.SolarHeatGain = SHG.ToString
            Else
                common.SolarHeatGain = ""
            End If
            If SHG2 <> Single.MaxValue Then
                common.SolarHeatGain2 = SHG2.ToString
            Else
                common.SolarHeatGain2 = ""
            End If
            ' The negative DP value is shown only when the positive one is set, joined as
            ' "positive / -negative": DPPos 50 with DPNeg 40 gives "50 / -40".
            If DPPos <> Single.MinValue Then
                common.DPRating = DPPos.ToString
                If DPNeg <> Single.MinValue Then
                    common.DPRating = common.DPRating + " / -" + DPNeg.ToString
                End If
            Else
                common.DPRating = ""
            End If
        End Sub

    End Class

#Region " EDIItem "
    Partial Public Class EDIItem
        Public QuestionGroupName As String
        Public QuestionName As String
        Public AnswerValue As String
        Public KeyPrefix As String
        Public IsQuestionVisible As Boolean
        Public QuestionBackendName As String
        Public QuestionDisplayName As String
        Public AnswerDisplayName As String
        Private _Key As String

        ''' <summary>
        ''' UniqueID is appended only when positive, so the first or only instance keeps the plain
        ''' prefix + group + question key and later ones stay distinct.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                If UniqueID > 0 Then
                    Return KeyPrefix + QuestionGroupName + QuestionName & UniqueID
                Else
                    Return KeyPrefix + QuestionGroupName + QuestionName
                End If
            End Get
        End Property
        ''' <summary>
        ''' "||" separates the parts so different group/question splits do not produce the same key.
        ''' </summary>
        Public Overridable ReadOnly Property QuestionLookupKey() As String
            Get
                Return Me.QuestionGroupName + "||" + Me.QuestionName
            End Get
        End Property
        Public Overridable ReadOnly Property QuestionAnswerLookupKey() As String
            Get
                Return Me.QuestionGroupName + "||" + Me.QuestionName + "||" + Me.AnswerValue
            End Get
        End Property
        ''' <summary>
        ''' An empty override falls back to QuestionName, and the override "!" forces an empty name;
        ''' any other value replaces the name.
        ''' </summary>
        Public Overridable Property EDIQuestionName() As String
            Get
                If _EDIQuestionName = "" Then
                    Return Me.QuestionName
                ElseIf _EDIQuestionName = "!" Then
                    Return ""
                Else
                    Return _EDIQuestionName
                End If
            End Get
            Set(ByVal Value As String)
                _EDIQuestionName = Value
            End Set
        End Property
        ''' <summary>
        ''' Same override rules as EDIQuestionName, falling back to AnswerValue.
        ''' </summary>
        Public Overridable Property EDIAnswerValue() As String
            Get
                If _EDIAnswerValue = "" Then
                    Return Me.AnswerValue
                ElseIf _EDIAnswerValue = "!" Then
                    Return ""
                Else
                    Return _EDIAnswerValue
                End If
            End Get
            Set(ByVal Value As String)
                _EDIAnswerValue = Value
            End Set
        End Property
        ''' <summary>
        ''' Until the setter runs, visibility follows IsQuestionVisible. Setting it marks the
        ''' override flag, after which the stored value is returned regardless of IsQuestionVisible.
        ''' </summary>
        Public Overridable Property EDIShowItem() As Boolean
            Get
                If _EDIShowOverride = 1 Then
                    Return _EDIShowItem
                Else
                    Return IsQuestionVisible
                End If
            End Get
            Set(ByVal Value As Boolean)
                _EDIShowItem = Value
                _EDIShowOverride = 1
            End Set
        End Property

        ''' <summary>
        ''' Delegates to the class's six-argument constructor with empty text values and False.
        ''' </summary>
        Sub New()
            MyClass.New("", "", "", "", False, "")
        End Sub

    End Class

#End Region

#End Region

End Class
