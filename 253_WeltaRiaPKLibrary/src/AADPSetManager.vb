''' <summary>
''' 03-10-11     Use this for all set managers/sets for ADPs.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AADPSetManager
    Inherits AEUEFParametric


#Region "Events"

    ''' <summary>
    ''' This is raised after Cells, LastWidths and LastHeights have been resized to the new
    ''' Count.
    ''' </summary>
    Public Event CellCountChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region


#Region "Constructors"

    Public Sub New()
        MyBase.New()

        'Default to a different layer. 
        DrawingSettings.LayerName = "Set Testing"

    End Sub

#End Region


#Region "Properties"

    ''' <summary>
    ''' Count is the number of slots and the length of Cells, LastWidths and LastHeights. It
    ''' must not be negative, since Count - 1 becomes an array upper bound.
    ''' </summary>
    Private iCount As Integer = 0
    ''' <summary>
    ''' How many rows/columns container.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Count() As Integer
        Get
            Return iCount
        End Get
        Set(ByVal value As Integer)
            ' iCount is stored before OnCellCountChanged runs, because that method sizes the
            ' arrays from Count.
            If iCount <> value Then
                iCount = value
                OnCellCountChanged()
                OnPropertyChanged("Count")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cells, LastWidths and LastHeights share indexes, holding slot i's child and its last
    ''' recorded size. A Nothing entry is an empty slot. The setter compares references, so
    ''' changing one element raises no change notification.
    ''' </summary>
    Private oCells() As AAdvacnedDrawingParametric = Nothing
    ''' <summary>
    ''' The list of ADPs in contains.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Property Cells() As AAdvacnedDrawingParametric()
        Get
            Return oCells
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric())
            If oCells IsNot value Then
                oCells = value
                OnPropertyChanged("Cells")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is written after each child is laid out. ResizeOverall compares the child's new
    ''' width against it to find how much to grow the container.
    ''' </summary>
    Private oLastWidths() As Double = Nothing
    ''' <summary>
    ''' Last width of each child. Used for recalc from child.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Property LastWidths() As Double()
        Get
            Return oLastWidths
        End Get
        Set(ByVal value As Double())
            If oLastWidths IsNot value Then
                oLastWidths = value
                OnPropertyChanged("LastWidths")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the height counterpart of LastWidths and is used the same way.
    ''' </summary>
    Private oLastHeights() As Double = Nothing
    ''' <summary>
    ''' Last height of each child. Used for recalc from child.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Property LastHeights() As Double()
        Get
            Return oLastHeights
        End Get
        Set(ByVal value As Double())
            If oLastHeights IsNot value Then
                oLastHeights = value
                OnPropertyChanged("LastHeights")
            End If
        End Set
    End Property

    Public Enum CollectionOrientations
        Horizontal
        Vertical
    End Enum

    Private oOrientation As CollectionOrientations = CollectionOrientations.Horizontal
    ''' <summary>
    ''' Determines whether the children will be arranged across or down.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Orientation() As CollectionOrientations
        Get
            Return oOrientation
        End Get
        Set(ByVal value As CollectionOrientations)
            If oOrientation <> value Then
                oOrientation = value
                OnPropertyChanged("Orientation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Going by the code, under ResizeSiblings held cells keep their size and the others share
    ''' what is left. Under ResizeOverall, a recalculation coming from a child resizes this
    ''' container by the child's change, and every cell keeps its current size. Recalculations
    ''' from other directions behave as ResizeSiblings.
    ''' </summary>
    Public Enum ChildSizingMethods
        ''' <summary>
        ''' Do NOT lengthen siblings when child is too small.
        ''' </summary>
        ''' <remarks></remarks>
        ResizeSiblings
        ''' <summary>
        ''' Lengthen siblings when child is too small.
        ''' </summary>
        ''' <remarks></remarks>
        ResizeOverall
    End Enum

    Private oChildSizingMethod As ChildSizingMethods = ChildSizingMethods.ResizeSiblings
    ''' <summary>
    ''' Determines the method used when a child is being recalculated for its size.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ChildSizingMethod() As ChildSizingMethods
        Get
            Return oChildSizingMethod
        End Get
        Set(ByVal value As ChildSizingMethods)
            If oChildSizingMethod <> value Then
                oChildSizingMethod = value
                OnPropertyChanged("ChildSizingMethod")
            End If
        End Set
    End Property

#End Region


#Region "Methods"

    ''' <summary>
    ''' Handles setting the cell to the specified position
    ''' </summary>
    ''' <param name="Position">The position to add the ADP to.</param>
    ''' <param name="SourceADP">The ADP to add to this set.</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetCellADP(ByVal Position As Integer, ByVal SourceADP As AAdvacnedDrawingParametric)

        'Take care of the existing item, if possible.
        If Cells(Position) IsNot Nothing Then
            ' Position must lie from 0 to Count - 1. The outgoing child is detached and given
            ' back standard recalculation, so it no longer takes its size from this set.
            Cells(Position).ParentADP = Nothing
        End If
        If Cells(Position) IsNot Nothing Then
            Cells(Position).RecalculationMethod = RecalculationMethods.Standard
        End If

        'Replace it with the new one.
        Cells(Position) = SourceADP

        'Take care of the new item.
        If Cells(Position) IsNot Nothing Then
            ' The incoming child takes its size from this set. Passing Nothing leaves the slot
            ' empty.
            Cells(Position).RecalculationMethod = RecalculationMethods.FromParent
        End If
        If Cells(Position) IsNot Nothing Then
            Cells(Position).ParentADP = Me
        End If

    End Sub

    ''' <summary>
    ''' Handles returning the cell specified by the position.
    ''' </summary>
    ''' <param name="Position">The position to search for the ADP."</param>
    ''' <remarks></remarks>
    Public Overridable Function GetCellADP(ByVal Position As Integer) As AAdvacnedDrawingParametric

        ' Position must lie from 0 to Count - 1. An empty slot gives Nothing.
        Return Cells(Position)

    End Function

    ''' <summary>
    ''' Get the position for the specified ADP.
    ''' </summary>
    ''' <param name="TargetADP">The ADP to find the position of.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetADPPosition(ByVal TargetADP As AAdvacnedDrawingParametric) As Integer

        ' The search matches by reference and returns the first match. Passing Nothing returns
        ' the first empty slot, or -1 if there is none.
        For i As Integer = 0 To Cells.GetUpperBound(0)
            If Cells(i) Is TargetADP Then
                Return i
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' What kind of ADP this object is.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ParentType() As ParentADPTypes
        Get
            Return ParentADPTypes.FullManagement
        End Get
    End Property

    Public Overrides ReadOnly Property ADPManagerType() As ADPManagerTypes
        Get
            Return ADPManagerTypes.SetManager
        End Get
    End Property

    ''' <summary>
    ''' ReDim Preserve keeps entries whose index is below the new Count. Growing adds empty
    ''' slots and zero sizes, while shrinking drops the trailing cells. A Count of zero leaves
    ''' all three arrays empty.
    ''' </summary>
    Protected Overridable Sub OnCellCountChanged()


        'Apply changes.
        ReDim Preserve Cells(Count - 1)
        ReDim Preserve LastWidths(Count - 1)
        ReDim Preserve LastHeights(Count - 1)

        ' All three arrays are resized before the event is raised, so handlers can index any
        ' of them up to Count - 1.
        RaiseEvent CellCountChanged(Me, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' Returns the child components of this object.
    ''' </summary>
    ''' <param name="SearchRecursively">If true, will return all children down the family tree.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()

        'Also the original children.
        Dim oChildren As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        'Add the other items.
        For Each thisADP As AAdvacnedDrawingParametric In Cells
            ' Each cell is added after the base class's children and just before its own
            ' descendants.
            oChildren.Add(thisADP)

            'Also add the children of the ADP.
            If SearchRecursively Then
                oChildren.AddRange(thisADP.GetChildADPs(SearchRecursively))
            End If
        Next

        Return oChildren.ToArray

    End Function

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        ' ResizeOverall only acts when the change came up from a child.
        ' LastRecalculationSource is that child, and the container grows or shrinks by how far
        ' the child moved from its last recorded size, in both axes. For example, a last width
        ' of 100 and a new width of 130 add 30 to Width.
        If ChildSizingMethod = ChildSizingMethods.ResizeOverall AndAlso RecalculationDirection = RecalculationDirections.FromChild Then
            Dim iChildPosition As Integer = GetADPPosition(LastRecalculationSource)
            ' GetADPPosition gives -1 when the source is not one of the cells, and the size
            ' step is then skipped.
            If iChildPosition >= 0 Then
                'This should work in both horizontal and vertical orientations.
                If Cells(iChildPosition).Width <> LastWidths(iChildPosition) Then Width = Width + (Cells(iChildPosition).Width - LastWidths(iChildPosition))
                If Cells(iChildPosition).Height <> LastHeights(iChildPosition) Then Height = Height + (Cells(iChildPosition).Height - LastHeights(iChildPosition))
            End If
        End If

        ' The base recalculation runs after the container's own size change, so it works with
        ' the new Width and Height.
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Prep.
        Dim dX As Double = StartX, dY As Double = StartY
        ' If every cell holds its size, the hold flags are cleared on the children themselves.
        ' Holding every cell therefore ends up the same as holding none, and the cells share
        ' the full size again.
        Dim bAllLocked As Boolean = True
        For i As Integer = 0 To Cells.GetUpperBound(0)
            If Cells(i).HoldSize = False Then
                bAllLocked = False
                Exit For
            End If
        Next
        If bAllLocked Then
            For Each thisADP As AAdvacnedDrawingParametric In Cells
                thisADP.HoldSize = False
            Next
        End If

        Select Case Orientation

            Case CollectionOrientations.Horizontal

                'Determine percentages.
                Dim dMainWidth As Double = Width, iUnlocked As Integer = Count
                ' Empty slots are not subtracted, so they still count as a share. Empty slots
                ' are skipped below without moving dX, so their share stays unused at the far
                ' end. With Width 300, Count 3 and one empty slot, the two cells get 100 each.
                For i As Integer = 0 To Cells.GetUpperBound(0)
                    If (Cells(i) IsNot Nothing) AndAlso _
                     (Cells(i).HoldSize Or _
                     (ChildSizingMethod = ChildSizingMethods.ResizeOverall And RecalculationDirection = RecalculationDirections.FromChild)) Then
                        dMainWidth -= Cells(i).Width
                        iUnlocked -= 1
                    End If
                Next
                For iCurrent As Integer = 0 To Cells.GetUpperBound(0)
                    If Cells(iCurrent) IsNot Nothing Then

                        'If necessary, get the base object.
                        Dim oLimiter As New GeneralShapeParametric
                        oLimiter.Shape = ExtendedShapes.Rectangle
                        oLimiter.StartX = dX : oLimiter.StartY = dY
                        ' A held cell, or any cell during a ResizeOverall pass from a child,
                        ' gets a slot of its own current width. Only the other cells use the
                        ' even share, so the division by iUnlocked is reached only for cells
                        ' that were counted in it.
                        If Cells(iCurrent).HoldSize Or _
                         (ChildSizingMethod = ChildSizingMethods.ResizeOverall And RecalculationDirection = RecalculationDirections.FromChild) Then
                            oLimiter.Width = Cells(iCurrent).Width
                        Else : oLimiter.Width = dMainWidth / iUnlocked
                        End If
                        oLimiter.Height = Height
                        oLimiter.Recalculate()
                        ' The slot rectangle is passed to GetIntersectionObject. A result with
                        ' components becomes the cell's base shape; otherwise the bare slot
                        ' rectangle is used.
                        Dim oBase As AAdvacnedDrawingParametric = GetIntersectionObject(oLimiter)
                        ' The cell's offset settings are applied only when a result exists and
                        ' the settings are not the empty ones.
                        If (oBase IsNot Nothing) And (Cells(iCurrent).AssignedOffsetSettings <> OffsetSettings.EmptyOffsetSettings) Then
                            oBase = oBase.GenerateOffsetShape(Cells(iCurrent).AssignedOffsetSettings)
                        End If

                        'Set the base object.
                        If (oBase IsNot Nothing) AndAlso (oBase.Components.Count > 0) Then
                            Cells(iCurrent).SimpleCopyFromExisting(oBase)
                        Else : Cells(iCurrent).SimpleCopyFromExisting(oLimiter)
                        End If
                        ' The child is recalculated with this set as the last source and
                        ' FromParent as the direction, matching the FromParent method given to
                        ' it in SetCellADP.
                        Cells(iCurrent).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

                        'Update the last widths/heights.
                        LastWidths(iCurrent) = Cells(iCurrent).Width
                        ' Sizes are recorded after the child's own recalculation, so the next
                        ' ResizeOverall pass measures a change against the size the child
                        ' actually ended with, not the slot it was given. The next slot then
                        ' starts where this slot ends, measured by slot width rather than the
                        ' child's final width.
                        LastHeights(iCurrent) = Cells(iCurrent).Height

                        'Change the position for the next one.
                        dX += oLimiter.Width

                    End If
                Next

            Case CollectionOrientations.Vertical

                'Determine percentages.
                Dim dMainHeight As Double = Height, iUnlocked As Integer = Count
                ' This uses the same sharing as the horizontal case, but with heights. Every
                ' slot spans the full Width, and dX stays at StartX.
                For i As Integer = 0 To Cells.GetUpperBound(0)
                    If (Cells(i) IsNot Nothing) AndAlso _
                     (Cells(i).HoldSize Or _
                     (ChildSizingMethod = ChildSizingMethods.ResizeOverall And RecalculationDirection = RecalculationDirections.FromChild)) Then
                        dMainHeight -= Cells(i).Height
                        iUnlocked -= 1
                    End If
                Next
                For iCurrent As Integer = 0 To Cells.GetUpperBound(0)
                    If Cells(iCurrent) IsNot Nothing Then

                        'If necessary, get the base object.
                        Dim oLimiter As New GeneralShapeParametric
                        oLimiter.Shape = ExtendedShapes.Rectangle
                        oLimiter.StartX = dX : oLimiter.StartY = dY
                        oLimiter.Width = Width
                        If Cells(iCurrent).HoldSize Or _
                         (ChildSizingMethod = ChildSizingMethods.ResizeOverall And RecalculationDirection = RecalculationDirections.FromChild) Then
                            oLimiter.Height = Cells(iCurrent).Height
                        Else : oLimiter.Height = dMainHeight / iUnlocked
                        End If
                        oLimiter.Recalculate()
                        Dim oBase As AAdvacnedDrawingParametric = GetIntersectionObject(oLimiter)
                        If (oBase IsNot Nothing) And (Cells(iCurrent).AssignedOffsetSettings <> OffsetSettings.EmptyOffsetSettings) Then
                            oBase = oBase.GenerateOffsetShape(Cells(iCurrent).AssignedOffsetSettings)
                        End If

                        'Set the base object.
                        If (oBase IsNot Nothing) AndAlso (oBase.Components.Count > 0) Then
                            Cells(iCurrent).SimpleCopyFromExisting(oBase)
                        Else : Cells(iCurrent).SimpleCopyFromExisting(oLimiter)
                        End If
                        Cells(iCurrent).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

                        'Update the last widths/heights.
                        LastWidths(iCurrent) = Cells(iCurrent).Width
                        LastHeights(iCurrent) = Cells(iCurrent).Height

                        'Change the position for the next one.
                        dY += oLimiter.Height

                    End If
                Next

        End Select

        ' This is raised only after every cell has been placed and recalculated.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

    ''' <summary>
    ''' Base layers come first, then each cell's layers in slot order, but only when
    ''' DrawChildrenParametrics is set. The same layer list is passed on to every cell.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim oAL As New ArrayList(MyBase.DrawMeLayers(oALLayers))

        If DrawChildrenParametrics Then
            For pos As Integer = 0 To Cells.GetUpperBound(0)
                oAL.AddRange(Me.Cells(pos).DrawMeLayers(oALLayers))
            Next
        End If

        Return oAL

    End Function

    ''' <summary>
    ''' Appends custom serialization values to the given XML writer. Not implemented in base class.
    ''' </summary>
    ''' <param name="Writer">XML writer to append the serialization.</param>
    ''' <param name="ForStandard">True to output values specific for standard serialization.</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        ' The base class's elements are written first.
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        'Get the default item for comparison.
        Dim DefaultADP As New GenericADPSetManager

        'Output values that are different.
        If Count <> DefaultADP.Count Then
            ' Count, Orientation and ChildSizingMethod are compared with a fresh
            ' GenericADPSetManager and written only when they differ from its defaults: 0,
            ' Horizontal and ResizeSiblings. A missing element leaves the loaded object's
            ' value unchanged.
            Writer.WriteStartElement("Count")
            Writer.WriteAttributeString(SerializationAttributeValue, Count.ToString)
            Writer.WriteEndElement()
        End If
        If Orientation <> DefaultADP.Orientation Then
            Writer.WriteStartElement("Orientation")
            ' Enumerations are written as their integer values, which the loader parses back
            ' with Integer.Parse.
            Writer.WriteAttributeString(SerializationAttributeValue, CInt(Orientation).ToString)
            Writer.WriteEndElement()
        End If
        If ChildSizingMethod <> DefaultADP.ChildSizingMethod Then
            Writer.WriteStartElement("ChildSizingMethod")
            Writer.WriteAttributeString(SerializationAttributeValue, CInt(ChildSizingMethod).ToString)
            Writer.WriteEndElement()
        End If
        ' Cells, LastWidths and LastHeights are written whenever the arrays exist, with one
        ' child element per slot, so their counts match the Count written above.
        If Cells IsNot Nothing Then
            Writer.WriteStartElement("Cells")
            For Each thisCellADP As AAdvacnedDrawingParametric In Cells
                Writer.WriteStartElement("Cell")
                ' WriteRaw inserts the child's serialization as it is, without escaping, so it
                ' must be well-formed XML for the document to load.
                Writer.WriteRaw(thisCellADP.GetSerialization(ForStandard, ForHashCode))
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
        End If
        If LastWidths IsNot Nothing Then
            Writer.WriteStartElement("LastWidths")
            For Each thisSize As Double In LastWidths
                Writer.WriteStartElement("Size")
                ' The invariant culture keeps the decimal separator the same on every machine,
                ' and the loader parses with the same culture.
                Writer.WriteAttributeString(SerializationAttributeValue, thisSize.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
        End If
        If LastHeights IsNot Nothing Then
            Writer.WriteStartElement("LastHeights")
            For Each thisSize As Double In LastHeights
                Writer.WriteStartElement("Size")
                Writer.WriteAttributeString(SerializationAttributeValue, thisSize.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Writer.WriteEndElement()
            Next
            Writer.WriteEndElement()
        End If

    End Sub

    ''' <summary>
    ''' Loads custom serialization values from the given XML node into the object. Not implemented in base class.
    ''' </summary>
    ''' <param name="SourceNode">XML node containing the object's serialization.</param>
    ''' <param name="FoundStandardValue">Standard value for the specified node if one was found. An Empty string should be considered not found. The value could be an empty string.</param>
    ''' <param name="CheckPKUpdate">True to check if serialized values needs to be converted for a newer ParadigmPlus version.</param>
    ''' <returns>String containing warning message. Empty string if there were no errors.</returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        Dim strWarning As String = ""

        Select Case SourceNode.Name

            Case "Count"

                ' An empty value leaves Count as it is. Setting Count resizes Cells,
                ' LastWidths and LastHeights, which the later length checks rely on.
                If FoundStandardValue.Length > 0 Then Count = Integer.Parse(FoundStandardValue)
                Exit Select

            Case "Orientation"

                If FoundStandardValue.Length > 0 Then Orientation = DirectCast(Integer.Parse(FoundStandardValue), CollectionOrientations)
                Exit Select

            Case "ChildSizingMethod"
                If FoundStandardValue.Length > 0 Then ChildSizingMethod = DirectCast(Integer.Parse(FoundStandardValue), ChildSizingMethods)
                Exit Select

            Case "Cells"

                ' A Cells element is only taken when its Cell count equals the current slot
                ' count; otherwise it is skipped without a warning. Count is written ahead of
                ' Cells, LastWidths and LastHeights, so reading elements in document order
                ' sizes the arrays before these checks run.
                If Cells.Length = SourceNode.ChildNodes.Count Then
                    For i As Integer = 0 To SourceNode.ChildNodes.Count - 1
                        ' Each Cell element wraps the child's serialization as its first child
                        ' node. A child that cannot be rebuilt leaves its slot unchanged.
                        Dim thisADP As AAdvacnedDrawingParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.ChildNodes(i).FirstChild, CheckPKUpdate)
                        If thisADP IsNot Nothing Then
                            thisADP.ParentADP = Me
                            SetCellADP(i, thisADP)
                        End If
                    Next
                End If
                Exit Select

            Case "LastWidths"

                ' The same length rule applies as for Cells. Sizes are parsed with the
                ' invariant culture they were written with.
                If LastWidths.Length = SourceNode.ChildNodes.Count Then
                    For i As Integer = 0 To SourceNode.ChildNodes.Count - 1
                        LastWidths(i) = Double.Parse(SourceNode.ChildNodes(i).Attributes(SerializationAttributeValue).Value, System.Globalization.CultureInfo.InvariantCulture)
                    Next
                End If
                Exit Select

            Case "LastHeights"

                If LastHeights.Length = SourceNode.ChildNodes.Count Then
                    For i As Integer = 0 To SourceNode.ChildNodes.Count - 1
                        LastHeights(i) = Double.Parse(SourceNode.ChildNodes(i).Attributes(SerializationAttributeValue).Value, System.Globalization.CultureInfo.InvariantCulture)
                    Next
                End If
                Exit Select


            Case Else
                ' Elements not named here go to the base class, and its warning text is
                ' returned.
                strWarning &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select


        Return strWarning

    End Function


#End Region


End Class


''' <summary>
''' A generic set manager.
''' </summary>
''' <remarks></remarks>
Public Class GenericADPSetManager
    Inherits AADPSetManager


#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region


End Class


''' <summary>
''' Empty is the default value, with Row 0 and Column 0, so under = it equals the real position
''' (0, 0).
''' </summary>
Public Structure ADPGridPosition


#Region "Static Memebers"

    ''' <summary>
    ''' Gets a GridPosition object that represents an empty position.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly Empty As ADPGridPosition


#End Region


#Region "Constructors"

    Public Sub New(ByVal NewRowIndex As Integer, ByVal NewColumnIndex As Integer)
        Row = NewRowIndex
        Column = NewColumnIndex
    End Sub

#End Region


#Region "Instance Members"

#Region "Properties"

    Public Row As Integer
    Public Column As Integer

#End Region

#Region "Operators"

    ''' <summary>
    ''' Two positions are equal when both Row and Column match.
    ''' </summary>
    Public Shared Operator =(ByVal ItemOne As ADPGridPosition, ByVal ItemTwo As ADPGridPosition) As Boolean
        If ItemOne.Row = ItemTwo.Row And ItemOne.Column = ItemTwo.Column Then
            Return True
        Else
            Return False
        End If
    End Operator

    Public Shared Operator <>(ByVal ItemOne As ADPGridPosition, ByVal ItemTwo As ADPGridPosition) As Boolean
        If ItemOne.Row <> ItemTwo.Row Or ItemOne.Column <> ItemTwo.Column Then
            Return True
        Else
            Return False
        End If
    End Operator

#End Region


#End Region


End Structure

Public Structure ADPCellOptions


#Region "Constructors"

    Public Sub New(ByVal NewFillOption As ADPCellFillOptions)
        FillOption = NewFillOption
    End Sub

#End Region


#Region "Instance Members"

#Region "Methods"

    ''' <summary>
    ''' Gets serialization for the current settings object.
    ''' </summary>
    ''' <param name="ForStandard"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

        Dim sbSerialization As New System.Text.StringBuilder
        Dim xwr As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sbSerialization, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)
        Dim oComponent As New GeneralShapeParametric

        xwr.WriteStartElement("ADPCellOptions")

        '<FillOption Value="0"/>
        xwr.WriteStartElement("FillOption")
        ' FillOption is written as its integer value.
        xwr.WriteAttributeString("Value", CInt(FillOption).ToString)
        xwr.WriteEndElement()

        xwr.WriteEndElement()

        ' Flush and Close must run before ToString so the builder holds the whole output.
        xwr.Flush()
        xwr.Close()

        Return sbSerialization.ToString

    End Function

    ''' <summary>
    ''' Updates the current object from the serialization node.
    ''' </summary>
    ''' <param name="ADPNode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim sbWarning As String = ""

        ' A node with any other name is ignored, and the warning text is always empty.
        If ADPNode.Name = "ADPCellOptions" Then

            '<FillOption Value="0"/>
            For Each xNode As System.Xml.XmlNode In ADPNode.ChildNodes
                Dim xValue As String = ""
                ' A child without a Value attribute is read as an empty string.
                If IsNothing(xNode.Attributes.Item("Value")) = False Then xValue = xNode.Attributes.Item("Value").Value

                Select Case xNode.Name

                    Case "FillOption"
                        FillOption = CInt(xValue)

                End Select
            Next

        End If

        Return sbWarning

    End Function

    ''' <summary>
    ''' Converts the serialization to an object.
    ''' </summary>
    ''' <param name="DrawingDetailNode"></param>
    ''' <param name="CheckPKUpdate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFromSerialization(ByVal DrawingDetailNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean, ByVal ParamArray ConstructorOptions() As Object) As ADPCellOptions

        ' If the node name does not match, the function ends without a Return and yields a
        ' default ADPCellOptions.
        If DrawingDetailNode.Name = "ADPCellOptions" Then

            Dim oCell As New ADPCellOptions
            oCell.LoadSerialization(DrawingDetailNode, CheckPKUpdate)
            Return oCell

        End If

    End Function

#End Region


#Region "Properties"

    Public FillOption As ADPCellFillOptions

#End Region


#End Region


End Structure

Public Class ADPGridManagerRow
    Implements System.ComponentModel.INotifyPropertyChanged


#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region


#Region "Instance Members"

#Region "Events"

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Notifies listeners how a property has been changed.
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)

        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))

    End Sub

#End Region

#Region "Properties"

    Private dValue As Double = 0
    Public Property Value() As Double
        Get
            Return dValue
        End Get
        Set(ByVal value As Double)
            If dValue <> value Then
                dValue = value
                OnPropertyChanged("Value")
            End If
        End Set
    End Property

    Private oSizingMethod As ADPGridManagerRowSizingMethods = ADPGridManagerRowSizingMethods.Percentage
    Public Property SizingMethod() As ADPGridManagerRowSizingMethods
        Get
            Return oSizingMethod
        End Get
        Set(ByVal value As ADPGridManagerRowSizingMethods)
            If oSizingMethod <> value Then
                oSizingMethod = value
                OnPropertyChanged("SizingMethod")
            End If
        End Set
    End Property

    Private bLocked As Boolean = False
    Public Property Locked() As Boolean
        Get
            Return bLocked
        End Get
        Set(ByVal value As Boolean)
            If bLocked <> value Then
                bLocked = value
                OnPropertyChanged("Locked")
            End If
        End Set
    End Property

    Private bSizingApplied As Boolean = True
    ''' <summary>
    ''' Property catches changes in inputs.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SizingApplied() As Boolean
        Get
            Return bSizingApplied
        End Get
        Set(ByVal value As Boolean)
            If bSizingApplied <> value Then
                bSizingApplied = value
                OnPropertyChanged("SizingApplied")
            End If
        End Set
    End Property

    Private bTempLocked As Boolean = False
    ''' <summary>
    ''' Temporarily lock reference height form being sized by user. 
    ''' Therefore the reference height ONLY changes when user makes 
    ''' direct changes to rim height.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TempLocked() As Boolean
        Get
            Return bTempLocked
        End Get
        Set(ByVal value As Boolean)
            If bTempLocked <> value Then
                bTempLocked = value
                OnPropertyChanged("TempLocked")
            End If
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' A row counts as locked when either the lasting or the temporary lock is set.
    ''' </summary>
    Public Function IsLocked() As Boolean
        If Locked Or TempLocked Then Return True Else Return False
    End Function

#End Region

#Region "Operators"

    ''' <summary>
    ''' Only SizingMethod, Value and Locked are compared, so rows that differ just in
    ''' SizingApplied or TempLocked count as equal. Both rows must be non-null, since their
    ''' members are read directly.
    ''' </summary>
    Public Shared Operator =(ByVal ItemOne As ADPGridManagerRow, ByVal ItemTwo As ADPGridManagerRow) As Boolean
        If ItemOne.SizingMethod = ItemTwo.SizingMethod And ItemOne.Value = ItemTwo.Value And ItemOne.Locked = ItemTwo.Locked Then
            Return True
        Else
            Return False
        End If
    End Operator

    Public Shared Operator <>(ByVal ItemOne As ADPGridManagerRow, ByVal ItemTwo As ADPGridManagerRow) As Boolean
        If ItemOne.SizingMethod <> ItemTwo.SizingMethod Or ItemOne.Value <> ItemTwo.Value Or ItemOne.Locked <> ItemTwo.Locked Then
            Return True
        Else
            Return False
        End If
    End Operator

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Gets serialization for the current settings object.
    ''' </summary>
    ''' <param name="ForStandard"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

        Dim sbSerialization As New System.Text.StringBuilder
        Dim xwr As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sbSerialization, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)
        Dim oComponent As New GeneralShapeParametric

        xwr.WriteStartElement("ADPGridManagerRow")

        '<Value Value="0"/>
        xwr.WriteStartElement("Value")
        ' The invariant culture keeps the number format the same on every machine, matching
        ' the parse on load.
        xwr.WriteAttributeString("Value", Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        xwr.WriteEndElement()

        '<SizingMethod Value="0"/>
        xwr.WriteStartElement("SizingMethod")
        xwr.WriteAttributeString("Value", CInt(SizingMethod).ToString)
        xwr.WriteEndElement()

        '<Locked Value="False"/>
        xwr.WriteStartElement("Locked")
        ' Booleans are written as "True" or "False", which Boolean.Parse reads back.
        xwr.WriteAttributeString("Value", Locked.ToString)
        xwr.WriteEndElement()

        '<SizingApplied Value="False"/>
        xwr.WriteStartElement("SizingApplied")
        xwr.WriteAttributeString("Value", SizingApplied.ToString)
        xwr.WriteEndElement()

        '<TempLocked Value="False"/>
        xwr.WriteStartElement("TempLocked")
        xwr.WriteAttributeString("Value", TempLocked.ToString)
        xwr.WriteEndElement()

        xwr.WriteEndElement()

        xwr.Flush()
        xwr.Close()

        Return sbSerialization.ToString

    End Function

    ''' <summary>
    ''' Updates the current object from the serialization node.
    ''' </summary>
    ''' <param name="ADPNode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String

        Dim sbWarning As String = ""

        If ADPNode.Name = "ADPGridManagerRow" Then

            '<Value Value="0"/>
            For Each xNode As System.Xml.XmlNode In ADPNode.ChildNodes
                Dim xValue As String = ""
                If IsNothing(xNode.Attributes.Item("Value")) = False Then xValue = xNode.Attributes.Item("Value").Value

                Select Case xNode.Name

                    ' Each element is optional, and a missing one leaves the current value.
                    Case "Value"    'Version 3.1.0
                        Value = Double.Parse(xValue, System.Globalization.CultureInfo.InvariantCulture)
                    Case "SizingMethod" 'Version 3.1.0
                        ' The text is the integer written by GetSerialization, converted back
                        ' to the enumeration.
                        SizingMethod = CType(xValue, ADPGridManagerRowSizingMethods)
                    Case "Locked"   'Version 3.1.0
                        Locked = Boolean.Parse(xValue)
                    Case "SizingApplied"    'Version 3.1.0
                        SizingApplied = Boolean.Parse(xValue)
                    Case "TempLocked"   'Version 3.1.0
                        TempLocked = Boolean.Parse(xValue)

                End Select
            Next

        End If

        Return sbWarning

    End Function

    ''' <summary>
    ''' Converts the serialization to an object.
    ''' </summary>
    ''' <param name="DrawingDetailNode"></param>
    ''' <param name="CheckPKUpdate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFromSerialization(ByVal DrawingDetailNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean, ByVal ParamArray ConstructorOptions() As Object) As ADPGridManagerRow

        ' A node with any other name yields Nothing.
        If DrawingDetailNode.Name = "ADPGridManagerRow" Then

            Dim oCell As New ADPGridManagerRow
            oCell.LoadSerialization(DrawingDetailNode, CheckPKUpdate)
            Return oCell

        End If

    End Function

#End Region

#End Region


End Class
