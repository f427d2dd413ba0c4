' Three grid and container managers for the drawing-parametric framework. GenericADPGroupManager
' is a concrete group manager that adds nothing of its own. AADPContainerManager holds one child
' ADP: it writes the child out as a nested element and reads it back, and during recalculation it
' keeps the child an offset copy of its own shape. WindowsetGridManager mirrors a windowset onto a
' grid in which even tracks hold windows and odd tracks hold the mulls between them. Its Sync
' methods copy values in each direction, and its IsSyncRequired methods apply the same mapping
' rules, so each pair must be changed together.
Option Explicit On
Option Strict On

''' <summary>
''' Concrete group manager that takes all of its behaviour from AADPGroupManager unchanged.
''' </summary>
Public Class GenericADPGroupManager
    Inherits AADPGroupManager

#Region "AADPGroupManager Members"

#End Region
End Class

#Region "ADPContainerManager Base Class"
''' <summary>
''' Container that wraps exactly one child ADP. Serialization, child enumeration and recalculation
''' all extend the base behaviour so that the child is included.
''' </summary>
Public MustInherit Class AADPContainerManager
    Inherits AEUEFParametric

#Region "Standard Constructors and Initialize"
#End Region

#Region " Members "
#Region "Public Properties"
    ''' <summary>
    ''' Base content is written first. The child element is written only when a child exists, so a
    ''' container without a child serializes exactly as its base does.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        If ChildADP IsNot Nothing Then
            Writer.WriteStartElement("ChildADP")
            ' WriteRaw inserts the child's serialization unescaped, so it must be a single
            ' well-formed element; LoadCustomSerialization reads it back as the element's
            ' FirstChild.
            Writer.WriteRaw(ChildADP.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
    End Sub
    ''' <summary>
    ''' Dispatches on the element name and passes unknown elements to the base. Only the base adds
    ''' text to Result; the ChildADP case contributes nothing to the returned string.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, _
                                                            ByVal CheckPKUpdate As Boolean) As String
        Dim Result As String = ""
        Select Case SourceNode.Name

            Case "ChildADP"
                ChildADP = GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                ' The ChildADP setter does not set the back-reference, so it is set here after
                ' loading so that the child knows its container.
                ChildADP.ParentADP = Me
            Case Else
                Result &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return Result
    End Function

    ''' <summary>
    ''' The order of the result is: the base's ADPs, then the direct child, then the child's own
    ''' descendants when searching recursively.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As WeltaRia.PKLibrary.AAdvacnedDrawingParametric()
        Dim Result As New System.Collections.Generic.List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        If ChildADP IsNot Nothing Then
            Result.Add(ChildADP)
            If SearchRecursively Then Result.AddRange(ChildADP.GetChildADPs(SearchRecursively))
        End If
        Return Result.ToArray
    End Function

    Private oChildADP As AAdvacnedDrawingParametric = Nothing
    Public Property ChildADP As AAdvacnedDrawingParametric
        Get
            Return oChildADP
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            ' Uses a reference comparison, so assigning the same instance again raises no
            ' PropertyChanged notification.
            If oChildADP IsNot value Then
                oChildADP = value
                OnPropertyChanged("ChildADP")
            End If
        End Set
    End Property

#Region "EUEF"
    ''' <summary>
    ''' Order matters. When the change comes from the child, the container first rebuilds its own
    ''' shape from the child's shape using the inverse offset, so the base recalculation runs on the
    ''' updated shape. The child is then regenerated from that result. The FromChild branch uses
    ''' ChildADP without a null check, so that direction requires a child to be set.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        If RecalculationDirection = RecalculationDirections.FromChild _
        Then SimpleCopyFromExisting(ChildADP.GenerateOffsetShape(ChildADP.AssignedOffsetSettings.GenerateInverseOffsetSettings))
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        If ChildADP IsNot Nothing Then
            ' Overwrites the child's shape with this container's shape offset by the child's own
            ' offset settings. This is the reverse of the inverse offset applied above.
            ChildADP.SimpleCopyFromExisting(GenerateOffsetShape(ChildADP.AssignedOffsetSettings))
            ' Recalculates the child with this container as the last source and the direction
            ' FromParent, marking the change as coming from above.
            ChildADP.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If
    End Sub

#End Region
  
#End Region

#End Region

#Region "Standard Methods"
#End Region
End Class

#End Region

#Region "ADPContainerManager for Generic ADP's"
''' <summary>
''' Container for generic ADPs that reports each finished recalculation to listeners.
''' </summary>
Public Class GenericADPContainerManager
    Inherits AADPContainerManager

#Region "EUEF"
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' Raised only after the base recalculation has also updated the child, so listeners see
        ' both shapes in their final state.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' A request to sync back to the window is made only while syncing is enabled; the
        ' Recalculated notification above is raised either way.
        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

#End Region

End Class
#End Region

''' <summary>
''' Grid manager bound to a windowset. N windows along an axis become 2N-1 grid tracks: windows sit
''' on even indices and mulls on the odd indices between them. For example, 3 windows wide gives 5
''' columns, with windows at 0, 2 and 4 and mulls at 1 and 3.
''' </summary>
Public Class WindowsetGridManager
    Inherits WeltaRia.PKLibrary.AADPGridManager

    ''' <summary>
    ''' Bindings are added only when the assigned item is a windowset. SizingMethod is bound to the
    ''' "Sizing Method" dimension only if the windowset has one, and it is always bound to the
    ''' windowset's GrowSize as an other.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()
        Select Case AssignedType
            Case ADPAssignedItemTypes.Windowset
                Dim SizingMethodDimension As Dimension = Nothing
                SizingMethodDimension = AssignedWindowset.Dimensions("Sizing Method")
                If SizingMethodDimension IsNot Nothing Then PropertyToDimension.Add("SizingMethod", SizingMethodDimension)

                ' Cells has no single backing value; its sync is computed from the windowset's
                ' window grid in SyncFromAssignedOther.
                PropertyToOther.Add("Cells", Nothing)
                PropertyToOther.Add("SizingMethod", AssignedWindowset.GrowSize)
                PropertyToOther.Add("RowCount", AssignedWindowset.NumberHigh)
                PropertyToOther.Add("ColumnCount", AssignedWindowset.NumberWide)

        End Select
    End Sub


    ''' <summary>
    ''' Folds the separate row and column sizing methods into one of four answers. Equal methods
    ''' give "Keep Size" or "Grow As Needed". Otherwise the answer follows the row method: if rows
    ''' keep and columns grow, the answer is "Grow Width / Keep Height".
    ''' </summary>
    Protected Overrides Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        MyBase.SyncToAssignedDimension(PropertyName, TargetDimension)
        Select Case PropertyName
            Case "SizingMethod"
                Dim NewAnswer As Answer = Nothing
                If RowSizingMethod = ColumnSizingMethod Then
                    Select Case RowSizingMethod
                        Case ADPGridSizingMethods.KeepSize : NewAnswer = TargetDimension.Answers("Keep Size")
                        Case ADPGridSizingMethods.GrowSize : NewAnswer = TargetDimension.Answers("Grow As Needed")
                    End Select
                Else
                    Select Case RowSizingMethod
                        Case ADPGridSizingMethods.KeepSize : NewAnswer = TargetDimension.Answers("Grow Width / Keep Height")
                        Case ADPGridSizingMethods.GrowSize : NewAnswer = TargetDimension.Answers("Keep Width / Grow Height")
                    End Select
                End If
                ' If the dimension lacks the matching answer, the current answer is left
                ' unchanged. Otherwise the new answer is recorded as answered by the user.
                If NewAnswer IsNot Nothing Then TargetDimension.SetCurrentAnswerAndAnsweredBy(NewAnswer, AnsweredBy.User)

        End Select
    End Sub

    ''' <summary>
    ''' The windowset stores window counts while the grid stores track counts, so counts are
    ''' converted back with (tracks + 1) \ 2. For example, 5 columns gives (5+1)\2 = 3 windows wide,
    ''' and an even count of 4 gives 5\2 = 2.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncToAssignedOther(PropertyName, TargetObject)
        Select Case PropertyName
            Case "SizingMethod"
                Select Case SizingMethod
                    Case ADPGridSizingMethods.KeepSize : AssignedWindowset.GrowSize = False
                    Case ADPGridSizingMethods.GrowSize : AssignedWindowset.GrowSize = True
                End Select
            Case "RowCount" : AssignedWindowset.NumberHigh = (RowCount + 1) \ 2
            Case "ColumnCount" : AssignedWindowset.NumberWide = (ColumnCount + 1) \ 2
        End Select
    End Sub

    ''' <summary>
    ''' The reverse of SyncToAssignedDimension. Each of the four answer names sets both sizing
    ''' methods. With no current answer, or an unrecognised name, both methods are left as they are.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        MyBase.SyncFromAssignedDimension(PropertyName, TargetDimension)
        Select Case PropertyName
            Case "SizingMethod"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    Select Case TargetDimension.CurrentAnswer.BackendName
                        Case "Keep Size"
                            RowSizingMethod = ADPGridSizingMethods.KeepSize
                            ColumnSizingMethod = ADPGridSizingMethods.KeepSize
                        Case "Grow Width / Keep Height"
                            RowSizingMethod = ADPGridSizingMethods.KeepSize
                            ColumnSizingMethod = ADPGridSizingMethods.GrowSize
                        Case "Keep Width / Grow Height"
                            RowSizingMethod = ADPGridSizingMethods.GrowSize
                            ColumnSizingMethod = ADPGridSizingMethods.KeepSize
                        Case "Grow As Needed"
                            RowSizingMethod = ADPGridSizingMethods.GrowSize
                            ColumnSizingMethod = ADPGridSizingMethods.GrowSize
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Only SizingMethod has an empty case here, so GrowSize is never copied back into the grid by
    ''' this override.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetObject)
        Select Case PropertyName
            Case "SizingMethod"
            Case "RowCount"
                ' N windows high becomes 2N-1 rows. Only the even (window) rows are switched to
                ' percentage sizing; mull rows keep their existing sizing. For example, N=3 gives
                ' 5 rows, and rows 0, 2 and 4 become percentage.
                RowCount = AssignedWindowset.NumberHigh + (AssignedWindowset.NumberHigh - 1)
                For RowPosition As Integer = 0 To RowCount - 1 Step 2 : RowDefinitions(RowPosition).SizingMethod = ADPGridManagerRowSizingMethods.Percentage : Next
            Case "ColumnCount"
                ColumnCount = AssignedWindowset.NumberWide + (AssignedWindowset.NumberWide - 1)
                For ColumnPosition As Integer = 0 To ColumnCount - 1 Step 2 : ColumnDefinitions(ColumnPosition).SizingMethod = ADPGridManagerColumnSizingMethods.Percentage : Next

            ' Walks two sets of indices together. RowPosition and ColumnPosition step by two
            ' across grid tracks, while RowGridPosition and ColumnGridPosition count windows one
            ' by one. For example, the window at (1,2) lands in grid cell (2,4).
            Case "Cells"
                Dim ColumnGridPosition As Integer = 0
                Dim RowGridPosition As Integer = 0
                ColumnCount = AssignedWindowset.NumberWide + (AssignedWindowset.NumberWide - 1)
                RowCount = AssignedWindowset.NumberHigh + (AssignedWindowset.NumberHigh - 1)

                For RowPosition As Integer = 0 To RowCount - 1 Step 2
                    ColumnGridPosition = 0

                    For ColumnPosition As Integer = 0 To ColumnCount - 1 Step 2
                        Dim RequiredADP As AAdvacnedDrawingParametric = Nothing, RequiredMull As Mull
                        Dim CurrentWindow As AWindow = AssignedWindowset.WindowsGrid.GetWindow(New GridPosition(RowGridPosition, ColumnGridPosition))
                        ' An empty window slot, or a window whose ADP is not an
                        ' AAdvacnedDrawingParametric, leaves the cell set to Nothing.
                        If CurrentWindow IsNot Nothing Then RequiredADP = TryCast(CurrentWindow.ADP, AAdvacnedDrawingParametric)
                        ' A cell is reassigned only when the reference differs, so cells that
                        ' already match are left untouched.
                        If Cells(RowPosition, ColumnPosition) IsNot RequiredADP Then SetCellADP(RowPosition, ColumnPosition, RequiredADP)

                        'check rightmull
                        If ColumnPosition < ColumnCount - 1 Then
                            ' The window's right mull goes in the odd column just after it; the
                            ' last window column has no such column. A missing window or mull
                            ' clears that cell.
                            RequiredADP = Nothing : RequiredMull = Nothing
                            If CurrentWindow IsNot Nothing Then RequiredMull = CurrentWindow.RightMull
                            If RequiredMull IsNot Nothing Then
                                RequiredADP = TryCast(RequiredMull.ADP, AAdvacnedDrawingParametric)
                                Dim SegmentedMullADP As ASegmentedMullADP = TryCast(RequiredMull.ADP, ASegmentedMullADP)
                                If SegmentedMullADP IsNot Nothing Then
                                    ' A segmented mull spans several grids, so the segment bounded
                                    ' by this manager is used when there is one; otherwise the
                                    ' whole mull ADP is used.
                                    Dim MatchingSegment As AMullSegmentADP = SegmentedMullADP.GetSegmentByBoundingADP(Me)
                                    If MatchingSegment IsNot Nothing Then RequiredADP = MatchingSegment
                                End If
                            End If

                            ' Only when the mull cell changes is its column made absolute, sized
                            ' to the mull's width (0 when there is none) and locked. An unchanged
                            ' cell keeps its current column definition.
                            If Cells(RowPosition, ColumnPosition + 1) IsNot RequiredADP Then
                                SetCellADP(RowPosition, ColumnPosition + 1, RequiredADP)
                                ColumnDefinitions(ColumnPosition + 1).SizingMethod = ADPGridManagerColumnSizingMethods.Absolute
                                If RequiredADP IsNot Nothing Then
                                    ColumnDefinitions(ColumnPosition + 1).Value = RequiredADP.Width
                                Else
                                    ColumnDefinitions(ColumnPosition + 1).Value = 0
                                End If
                                ColumnDefinitions(ColumnPosition + 1).Locked = True
                            End If
                        End If

                        'check Top mull
                        If RowPosition < RowCount - 1 Then
                            ' The window's top mull is placed in the odd row just after the
                            ' window's row; the last window row has none. It is found by the same
                            ' rules as the right mull.
                            RequiredADP = Nothing : RequiredMull = Nothing
                            If CurrentWindow IsNot Nothing Then RequiredMull = CurrentWindow.TopMull
                            If RequiredMull IsNot Nothing Then
                                RequiredADP = TryCast(RequiredMull.ADP, AAdvacnedDrawingParametric)
                                Dim SegmentedMullADP As ASegmentedMullADP = TryCast(RequiredMull.ADP, ASegmentedMullADP)
                                If SegmentedMullADP IsNot Nothing Then
                                    Dim MatchingSegment As AMullSegmentADP = SegmentedMullADP.GetSegmentByBoundingADP(Me)
                                    If MatchingSegment IsNot Nothing Then RequiredADP = MatchingSegment
                                End If
                            End If

                            If Cells(RowPosition + 1, ColumnPosition) IsNot RequiredADP Then
                                SetCellADP(RowPosition + 1, ColumnPosition, RequiredADP)
                                RowDefinitions(RowPosition + 1).SizingMethod = ADPGridManagerRowSizingMethods.Absolute
                                If RequiredADP IsNot Nothing Then
                                    ' Mull rows take the mull's Height, while mull columns above
                                    ' take its Width.
                                    RowDefinitions(RowPosition + 1).Value = RequiredADP.Height
                                Else
                                    RowDefinitions(RowPosition + 1).Value = 0
                                End If
                                RowDefinitions(RowPosition + 1).Locked = True
                            End If
                        End If


                        ' The window index advances by one for each grid step of two, which keeps
                        ' the two index systems aligned.
                        ColumnGridPosition += 1
                    Next
                    RowGridPosition += 1
                Next
        End Select
    End Sub


    ''' <summary>
    ''' Mirrors SyncToAssignedDimension and reports True when the dimension's answer differs from
    ''' the one that method would choose. If the dimension has no current answer, this override
    ''' reports no sync needed.
    ''' </summary>
    Protected Friend Overrides Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        If MyBase.IsSyncRequiredForDimension(PropertyName, TargetDimension) Then Return True
        Select Case PropertyName
            Case "SizingMethod"
                If TargetDimension.CurrentAnswer IsNot Nothing Then
                    If RowSizingMethod = ColumnSizingMethod Then
                        Select Case RowSizingMethod
                            Case ADPGridSizingMethods.KeepSize : If TargetDimension.CurrentAnswer.BackendName <> "Keep Size" Then Return True
                            Case ADPGridSizingMethods.GrowSize : If TargetDimension.CurrentAnswer.BackendName <> "Grow As Needed" Then Return True
                        End Select
                    Else
                        Select Case RowSizingMethod
                            Case ADPGridSizingMethods.KeepSize : If TargetDimension.CurrentAnswer.BackendName <> "Grow Width / Keep Height" Then Return True
                            Case ADPGridSizingMethods.GrowSize : If TargetDimension.CurrentAnswer.BackendName <> "Keep Width / Grow Height" Then Return True
                        End Select
                    End If
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Uses the same mapping rules as the SyncTo and SyncFrom methods. For SizingMethod, the single
    ''' SizingMethod value is compared with GrowSize. Counts are compared against 2N-1.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True
        Select Case PropertyName
            Case "SizingMethod"
                If AssignedWindowset.GrowSize Then
                    If SizingMethod <> ADPGridSizingMethods.GrowSize Then Return True
                Else
                    If SizingMethod <> ADPGridSizingMethods.KeepSize Then Return True
                End If
            Case "RowCount" : If RowCount <> AssignedWindowset.NumberHigh + (AssignedWindowset.NumberHigh - 1) Then Return True
            Case "ColumnCount" : If ColumnCount <> AssignedWindowset.NumberWide + (AssignedWindowset.NumberWide - 1) Then Return True
            Case "Cells"
                Dim ColumnGridPosition As Integer = 0
                Dim RowGridPosition As Integer = 0
                Dim TargetADPColumnCount As Integer = 0
                Dim TargetADPRowCount As Integer = 0
                TargetADPColumnCount += AssignedWindowset.NumberWide + (AssignedWindowset.NumberWide - 1)
                TargetADPRowCount += AssignedWindowset.NumberHigh + (AssignedWindowset.NumberHigh - 1)
                ' A size mismatch is reported before the cell walk, so the cell indices below stay
                ' within the windowset's expected grid.
                If ColumnCount <> TargetADPColumnCount Or RowCount <> TargetADPRowCount Then Return True

                For RowPosition As Integer = 0 To RowCount - 1 Step 2
                    ColumnGridPosition = 0

                    For ColumnPosition As Integer = 0 To ColumnCount - 1 Step 2
                        Dim RequiredADP As AAdvacnedDrawingParametric = Nothing, RequiredMull As Mull
                        Dim CurrentWindow As AWindow = AssignedWindowset.WindowsGrid.GetWindow(New GridPosition(RowGridPosition, ColumnGridPosition))
                        If CurrentWindow IsNot Nothing Then RequiredADP = TryCast(CurrentWindow.ADP, AAdvacnedDrawingParametric)
                        ' Each cell is checked with the same window and mull lookup as
                        ' SyncFromAssignedOther, returning at the first difference. Row and column
                        ' definitions are not compared.
                        If Cells(RowPosition, ColumnPosition) IsNot RequiredADP Then Return True

                        'check rightmull
                        If ColumnPosition < ColumnCount - 1 Then
                            RequiredADP = Nothing : RequiredMull = Nothing
                            If CurrentWindow IsNot Nothing Then RequiredMull = CurrentWindow.RightMull
                            If RequiredMull IsNot Nothing Then
                                RequiredADP = TryCast(RequiredMull.ADP, AAdvacnedDrawingParametric)
                                Dim SegmentedMullADP As ASegmentedMullADP = TryCast(RequiredMull.ADP, ASegmentedMullADP)
                                If SegmentedMullADP IsNot Nothing Then
                                    Dim MatchingSegment As AMullSegmentADP = SegmentedMullADP.GetSegmentByBoundingADP(Me)
                                    If MatchingSegment IsNot Nothing Then RequiredADP = MatchingSegment
                                End If
                            End If

                            ' Same right-mull lookup as in the Cells sync, including the
                            ' preference for a segment bounded by this manager.
                            If Cells(RowPosition, ColumnPosition + 1) IsNot RequiredADP Then Return True
                        End If

                        'check Top mull
                        If RowPosition < RowCount - 1 Then
                            RequiredADP = Nothing : RequiredMull = Nothing
                            If CurrentWindow IsNot Nothing Then RequiredMull = CurrentWindow.TopMull
                            If RequiredMull IsNot Nothing Then
                                RequiredADP = TryCast(RequiredMull.ADP, AAdvacnedDrawingParametric)
                                Dim SegmentedMullADP As ASegmentedMullADP = TryCast(RequiredMull.ADP, ASegmentedMullADP)
                                If SegmentedMullADP IsNot Nothing Then
                                    Dim MatchingSegment As AMullSegmentADP = SegmentedMullADP.GetSegmentByBoundingADP(Me)
                                    If MatchingSegment IsNot Nothing Then RequiredADP = MatchingSegment
                                End If
                            End If

                            ' Same top-mull lookup, checking the odd row after the window.
                            If Cells(RowPosition + 1, ColumnPosition) IsNot RequiredADP Then Return True
                        End If


                        ColumnGridPosition += 1
                    Next
                    RowGridPosition += 1
                Next
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Recalculation is allowed only when both the base checks and IsShapeValidToRecalculate pass.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate() Then Return False
        If IsShapeValidToRecalculate() Then Return True
        Return False
    End Function

End Class
