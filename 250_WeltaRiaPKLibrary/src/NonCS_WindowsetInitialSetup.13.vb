' Prunes a product tree, groups mulled windows into common frame groups, and supplies overridable
' defaults for nomenclature search, tree-node ordering and Look construction. ModifyProductTree
' gets two removal lists from ProductTreeFilter_BuildRemovalList, uses FilteringArrayIsEmpty to
' skip all work when both are empty, and then uses the recursive NodeHasChildren to drop branches
' that lead to no product. GenerateFrameGroups walks the mulls of a window group, merges
' overlapping groups as it goes, and then names and sorts the result. SubUnitUpdateLayoutContext
' collects added and removed subunits and disposes the removed ones.
Imports WeltaRia.Data
Imports System.Linq.Enumerable

Partial Public Class NonCS_WindowsetInitialSetup
    Inherits VSAPKLibrary

#Region "Enumerations"
    ''' <summary>
    ''' The type of filters for the function ProductTreeFilter_BuildRemovalList
    ''' </summary>
    ''' <remarks>WSID corresponds to the image shown in the Cad Layout view. Tree_Node corresponds to the parent tree node.</remarks>
    Public Enum ProductTreeFilter_Option
        ''' <summary>
        ''' Entries in this list are compared with windowset names; a windowset whose name is listed
        ''' does not keep its tree node alive in ModifyProductTree.
        ''' </summary>
        WSID_Image
        ''' <summary>
        ''' Entries in this list are display-name paths joined by "::::", for example "A::::B::::C",
        ''' which ModifyProductTree resolves from the top level down.
        ''' </summary>
        Tree_Node
    End Enum
    Public Enum SidelightLocation 'For future expandability
        Left
        Right
    End Enum
#Region "Private Enumerations"
    Private Enum StandardLayoutQuestionTypes
        Wide
        High
    End Enum
#End Region
#End Region

#Region "Create Product Function"
    Protected Class SubunitUpdateLayoutTypeInfo
        Public NewShownSeparate As Boolean
        Public NewNames() As String
        Public NewSubUnits() As AWindow
        Public OldSubUnits As WindowList
    End Class
    ''' <summary>
    ''' Dispose only touches Removed; Added and CopiedFrom are left as they are, so subunits placed
    ''' in Removed must not be used after the context is disposed.
    ''' </summary>
    Protected Class SubUnitUpdateLayoutContext
        Implements IDisposable

        Public ParentContext As SubUnitUpdateLayoutContext
        Public TypesToCreate As New List(Of SubUnitTypes)
        ''' <summary>
        ''' Unlike the other collections, this dictionary is not created here, so it stays Nothing
        ''' until a caller assigns it.
        ''' </summary>
        Public InfoPerType As Dictionary(Of SubUnitTypes, SubunitUpdateLayoutTypeInfo)
        Public Added As New SubUnitList
        ''' <summary>SubUnits that were completely removed.</summary>
        Public Removed As New SubUnitList
        Public CopiedFrom As New Dictionary(Of AWindow, AWindow)(0)
        Private LibraryObject As MIREVELLibrary
        Public Sub New(ByVal libraryObject As MIREVELLibrary)
            Me.LibraryObject = libraryObject
        End Sub
        ''' <summary>
        ''' Builds a new list on every read, so it is a snapshot of Added; later additions do not
        ''' appear in a list already returned.
        ''' </summary>
        Public ReadOnly Property AddedIDs() As List(Of Guid)
            Get
                Dim res As New List(Of Guid)(Added.Count)
                For Each a As AWindow In Added
                    res.Add(a.ID)
                Next
                Return res
            End Get
        End Property
#Region "Finalization and disposal"
        ''' <summary>
        ''' Clearing after disposal means a second Dispose call finds nothing and disposes nothing
        ''' twice.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each a As AWindow In Removed
                a.Dispose()
            Next a
            Removed.Clear()
        End Sub
#End Region
    End Class
#End Region

#Region "Product Tree Modification Functions"
    ''' <summary>
    ''' Removes listed header and child nodes by path, then, outside nomenclature brands, removes
    ''' every branch whose node IDs match no windowset or quick code; the same list is changed in
    ''' place and returned.
    ''' </summary>
    Public Overridable Function ModifyProductTree(ByVal tree As Data.TreeNodeList, ByVal lowerWSID As Integer) As Data.TreeNodeList
        If tree.Count = 0 Then Return tree
        '//Display nomenclature pts if user is pic'ing
        Dim nomenclatureHDInstanceNode As TreeNode = Nothing
        Dim nomenclatureChildNode As TreeNode = Nothing
        Dim nomenclatureParentInstanceNode As NormalTreeNode = Nothing
        Dim nomenclatureHDArray() As String
        Dim i As Integer
        Dim HeaderToRemove As String

        Dim SearchProductTree_TreeNodes() As String = ProductTreeFilter_BuildRemovalList(ProductTreeFilter_Option.Tree_Node, lowerWSID)
        Dim SearchProductTree_WSIDImages() As String = ProductTreeFilter_BuildRemovalList(ProductTreeFilter_Option.WSID_Image, lowerWSID)
        ' When neither filter has entries, the tree is returned untouched, including the
        ' product-based pruning further down.
        If FilteringArrayIsEmpty(SearchProductTree_TreeNodes) AndAlso FilteringArrayIsEmpty(SearchProductTree_WSIDImages) Then Return tree

        '//First deal with the views
        For Each HeaderToRemove In SearchProductTree_TreeNodes
            nomenclatureHDArray = Split(HeaderToRemove, "::::")

            Dim headerNodeFound As Boolean = False ' to be set to True when we hit header instance node
            Dim childNodeFound As Boolean = False ' to be set to True when we hit child instance node
            For Each node As TreeNode In tree
                If node.DisplayName = nomenclatureHDArray(0) Then
                    childNodeFound = False
                    ' A one-segment path names a top-level node; it is removed after this loop
                    ' ends so the tree is not changed while it is being enumerated.
                    If UBound(nomenclatureHDArray) = 0 Then
                        headerNodeFound = True
                        nomenclatureHDInstanceNode = node
                        Exit For
                    End If

                    nomenclatureParentInstanceNode = TryCast(node, NormalTreeNode)
                    ' With three or more segments, the middle segments are followed one level at a
                    ' time; for "A::::B::::C", segment B is looked up among the children of A.
                    If UBound(nomenclatureHDArray) > 1 Then
                        ' The current node might contain children. Follow the known children down the path.
                        For i = 1 To UBound(nomenclatureHDArray) - 1
                            Dim nextParentNode As NormalTreeNode = Nothing
                            If Not nomenclatureParentInstanceNode Is Nothing AndAlso Not nomenclatureParentInstanceNode.Children Is Nothing Then
                                For Each nomenclatureChildNode In nomenclatureParentInstanceNode.Children
                                    If nomenclatureChildNode.DisplayName = nomenclatureHDArray(i) Then
                                        nextParentNode = TryCast(nomenclatureChildNode, NormalTreeNode)
                                        Exit For
                                    End If
                                Next
                            End If
                            ' When a middle segment is not found, the parent becomes Nothing, so
                            ' the final child search is skipped and nothing is removed for this
                            ' path.
                            nomenclatureParentInstanceNode = nextParentNode
                        Next
                    End If

                    ' Look for the last node of the path among the children.
                    If Not nomenclatureParentInstanceNode Is Nothing AndAlso Not nomenclatureParentInstanceNode.Children Is Nothing Then
                        For Each nomenclatureChildNode In nomenclatureParentInstanceNode.Children
                            If nomenclatureChildNode.DisplayName = nomenclatureHDArray(UBound(nomenclatureHDArray)) Then
                                ' The flag is needed because a For Each loop that ends without a
                                ' match leaves the loop variable on the last child, which would
                                ' otherwise be removed wrongly.
                                childNodeFound = True
                                Exit For
                            End If
                        Next
                    End If

                    ' If child is found (not null) remove it from the tree.
                    If childNodeFound AndAlso Not nomenclatureChildNode Is Nothing Then
                        nomenclatureParentInstanceNode.Children.Remove(nomenclatureChildNode)
                    End If
                    ' Only the first top-level node whose name matches the first segment is
                    ' examined; later nodes with the same name are left alone.
                    Exit For
                End If
            Next node

            ' Remove the node if it was found.
            If headerNodeFound AndAlso Not nomenclatureHDInstanceNode Is Nothing Then
                tree.Remove(nomenclatureHDInstanceNode)
            End If
        Next HeaderToRemove

        If LibraryObject.DataAccess Is Nothing OrElse Not LibraryObject.DataAccess.IsNomenclatureBrand Then
            '//Now deal with the places
            ' get all windowset tree nodes
            Dim treeNodesThatHaveProducts As New HashSet(Of Integer)
            For Each windowset As WindowSetInfo In DataAccess.GetAllWindowsets
                ' A Nothing image list lets every windowset count; otherwise listed names are
                ' skipped, so their tree nodes can be pruned unless another product uses the same
                ' tree ID.
                If SearchProductTree_WSIDImages Is Nothing OrElse Not SearchProductTree_WSIDImages.Contains(windowset.WindowSetName) Then treeNodesThatHaveProducts.Add(windowset.TreeID)
            Next windowset
            ' get all full line tree nodes
            If DataAccess.WebContext = ZALDETIA.CommonLibrary.WebConfiguratorContext.None Then
                For Each fdg As QuickCode In DataAccess.GetAllQuickCodes()
                    treeNodesThatHaveProducts.Add(fdg.TreeID)
                Next fdg
            End If
            Dim nodesToRemove As New List(Of NormalTreeNode)
            ' Nodes are gathered first and removed afterwards so the tree is not changed during
            ' enumeration; NodeHasChildren also prunes inside each node that is kept.
            For Each node As NormalTreeNode In tree
                If Not Me.NodeHasChildren(node, treeNodesThatHaveProducts) Then
                    nodesToRemove.Add(node)
                End If
            Next node
            For Each node As NormalTreeNode In nodesToRemove
                tree.Remove(node)
            Next node
        End If
        Return tree
    End Function
    ''' <summary>
    ''' Returns True when this node's ID is in the set or any NormalTreeNode below it returns True,
    ''' and removes each child NormalTreeNode that returns False. Example: A (ID 5) has children B
    ''' (ID 7) and C (ID 9) with set {7}; C is removed and A returns True. Children of other node
    ''' types are kept and do not count.
    ''' </summary>
    Private Function NodeHasChildren(ByVal node As NormalTreeNode, ByRef treeNodesThatHaveProducts As HashSet(Of Integer)) As Boolean
        Dim res As Boolean = False
        If node.Children IsNot Nothing Then
            Dim nodesToRemove = New List(Of NormalTreeNode)()
            For Each child In node.Children
                If TypeOf child Is NormalTreeNode Then
                    Dim nh = NodeHasChildren(TryCast(child, NormalTreeNode), treeNodesThatHaveProducts)
                    res = res Or nh
                    If Not nh Then
                        nodesToRemove.Add(TryCast(child, NormalTreeNode))
                    End If
                End If
            Next
            ' Removal happens after the loop so Children is not changed while it is being
            ' enumerated.
            For Each node_ As NormalTreeNode In nodesToRemove
                node.Children.Remove(node_)
            Next
        End If
        ' The node's own ID is checked last, so a node with a product keeps its place even when
        ' all its children were pruned.
        If treeNodesThatHaveProducts.Contains(node.ID) Then res = True
        Return res
    End Function
#End Region
#Region "Layout Functions"

    ''' <summary>
    ''' Nothing, a zero-length array and an array whose only element is Nothing all count as empty.
    ''' </summary>
    Private Function FilteringArrayIsEmpty(ByVal filteringArray As String()) As Boolean
        If filteringArray Is Nothing OrElse filteringArray.Length = 0 Then
            Return True
        ElseIf filteringArray.Length = 1 AndAlso filteringArray(0) Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function


#End Region

#Region "Helper functions for Project modification specific to this installation."
    ''' <summary>
    ''' Only Penta corner units are changed; windows are given sides in the order of the Windows
    ''' collection.
    ''' </summary>
    Private Sub SetCornerUnitWindowLocations(ByVal SourceWindowset As AWindowset)
        'Window #1 of a CornerUnit goes in "Side 1" for Pentas.
        If SourceWindowset.ProductConfiguration = ProductConfigurations.Corner_Unit_Penta Then
            Dim i As Integer = 1
            Dim CurrentSide As String = "Side 1"

            Dim WindowLocation As Dimension
            Dim tempLayoutQuestion1 As Question

            tempLayoutQuestion1 = SourceWindowset.LayoutQuestions("Side 1 Number Wide")
            If Not tempLayoutQuestion1 Is Nothing Then
                For Each w As AWindow In SourceWindowset.Windows
                    ' With "Side 1 Number Wide" at 2 and four windows, windows 1 and 2 get "Side
                    ' 1" and windows 3 and 4 get "Side 2".
                    If i > tempLayoutQuestion1.CurrentFloatValue Then
                        CurrentSide = "Side 2"
                    End If
                    WindowLocation = w.Dimensions("Corner Unit Location")
                    If Not WindowLocation Is Nothing Then
                        Dim a2 As Answer = WindowLocation.Answers(CurrentSide)
                        If Not a2 Is Nothing Then
                            WindowLocation.SetCurrentAnswerAndAnsweredBy(a2, AnsweredBy.Program)
                        End If
                    End If
                    ' The counter also advances for windows that lack the dimension or answer, so
                    ' they still use up a Side 1 position.
                    i += 1
                Next
            End If
        End If
    End Sub
#End Region

#Region "Default Layout Added to a Projected Project"
    'This section of code currently does not handle Combination Projects
#Region "Private structures"
    Public Structure ForecastedWindowSeriesInformation
        Public ID As Integer
        Public Name As String
        Public Sub New(ByVal NewID As Integer, ByVal NewName As String)
            ID = NewID
            Name = NewName
        End Sub
    End Structure
    Public Structure ForecastedWindowShapeInformation
        Public Shape As WindowTypes
        Public Facing As FacingTypes
        Public Location As StandardWindowLocations
        Public Sub New(ByVal NewShape As WindowTypes, ByVal NewFacing As FacingTypes, ByVal NewLocation As StandardWindowLocations)
            Shape = NewShape
            Facing = NewFacing
            Location = NewLocation
        End Sub
    End Structure
#End Region

#End Region
#Region "Common Frame Group Layout Functions"

    ''' <summary>
    ''' Builds one frame group per connected set of windows joined by qualifying mulls, merging
    ''' groups whenever a mull links windows already in different groups. Each window not reached by
    ''' such a mull gets a group of its own, so every window of the source group ends up in exactly
    ''' one group.
    ''' </summary>
    Public Overridable Function GenerateFrameGroups(ByVal parameters As GenerateFrameGroupsParam) As FrameGroupCollection
        Dim res As New FrameGroupCollection()
        Dim m As New MullList
        Dim s As New List(Of AWindow)
        Dim l As New List(Of FrameGroup)
        For Each mull As Mull In parameters.SourceWindowGroup.mulls
            ' Mulls of other types are ignored, so the windows they join are grouped only through
            ' other mulls or end up alone.
            If Not parameters.SourceMullTypes.Contains(mull.MullType) Then Continue For
            Dim NewFrameGroup As Boolean = False
            Dim fg As FrameGroup
            Dim w As AWindow
            Dim OldFrameGroupsForMull As WindowList = SharedLibrary.GetAllWindowsInMull(mull)
            l.Clear()
            ' An empty MullOptionType accepts every mull; otherwise only mulls whose selected
            ' option has that backend name take part.
            If String.IsNullOrEmpty(parameters.MullOptionType) Or (mull.SelectedMullOption IsNot Nothing AndAlso mull.SelectedMullOption.BackendName = parameters.MullOptionType) Then
                fg = Nothing
                m.Add(mull)
                If res.Count > 0 Then
                    ' For each window of this mull, finds the first existing group holding it
                    ' whose type and option fit, and collects each distinct group found in l.
                    For Each w In OldFrameGroupsForMull
                        For Each cfg As FrameGroup In res
                            If cfg.WIDs.Contains(w) AndAlso parameters.SourceMullTypes.Contains(cfg.SubGroupType) Then 'Only group windows if mulls are shown joined
                                If String.IsNullOrEmpty(parameters.MullOptionType) OrElse cfg.MullOptionType = parameters.MullOptionType Then
                                    fg = cfg
                                    Exit For
                                End If
                            End If
                        Next cfg
                        If fg IsNot Nothing AndAlso Not l.Contains(fg) Then
                            l.Add(fg)
                        End If
                    Next w
                End If
                If IsNothing(fg) Then
                    fg = New FrameGroup
                    NewFrameGroup = True
                End If
                ' If the mull touches several groups they are merged into the first one. Example:
                ' M1 joins W1 and W2, M2 joins W3 and W4, then M3 joins W2 and W3; M3 finds both
                ' groups, moves W3, W4 and M2 into the first, and drops the second from res.
                If l.Count > 1 Then
                    Dim MainGroup As FrameGroup = l(0)
                    For i As Integer = 1 To l.Count - 1
                        Dim temp As FrameGroup = l(i)
                        ' moving windows from the temp window group to the main window group
                        For Each GroupWin As AWindow In temp.WIDs
                            MainGroup.AddWindow(GroupWin)
                        Next
                        For Each GroupMull As Mull In temp.Mulls
                            MainGroup.AddMull(GroupMull)
                        Next
                        For j As Integer = 0 To res.Count - 1
                            If res(j) Is temp Then
                                ' fg may point to a group that was just merged away, so it is
                                ' redirected to the group that now holds its windows.
                                If fg Is res(j) Then
                                    fg = MainGroup
                                End If
                                res.RemoveAt(j)
                                Exit For
                            End If
                        Next
                    Next i
                End If
                ' s records every window already grouped, which the single-window pass below
                ' relies on.
                For Each w In OldFrameGroupsForMull
                    fg.AddWindow(w)
                    If Not s.Contains(w) Then
                        s.Add(w)
                    End If
                Next w
                fg.AddMull(mull)
                If NewFrameGroup Then
                    res.Add(fg)
                End If
            End If
        Next mull

        ' Each window not joined by a qualifying mull becomes its own one-window group.
        For Each w As AWindow In parameters.SourceWindowGroup.GetAllWindows
            If Not s.Contains(w) Then
                Dim NewFrameGroup As New FrameGroup()
                NewFrameGroup.AddWindow(w)
                res.Add(NewFrameGroup)
                s.Add(w)
            End If
        Next w
        ' Names are numbered from 1 in the order of res, so merges and removals above change which
        ' group gets which number.
        For i As Integer = 1 To res.Count
            Dim SWg As FrameGroup = res(i - 1)
            SWg.GroupName = "Common Frame Group " & i 'This is done here to make the corrections easier to implement if the naming scheme changes.
            If parameters.GenerateOuterSegments Then  'only generate when called from BP PK currently the outer segment is calculated twice in a standard BP import!
                SWg.OuterSegments = SharedLibrary.CalcComLengthHelpers.GetOuterSegments(SWg.WIDs)
            End If
            ' Windows are sorted after the outer segments are computed, so the sort does not
            ' affect that calculation.
            SWg.WIDs.Sort(New IMulledStartYXComparer())
        Next
        Return res
    End Function

#End Region
#Region "Methods Previously Located in NonCS_DefaultNomenclatureSearch"
    ''' <summary>
    ''' Default settings: the search is not limited to the default layout, and dimensions must be
    ''' present for a search.
    ''' </summary>
    Public Overridable Sub GetNomenclatureSearchSettings(ByVal Params As GetNomenclatureSearchSettingsParams)
        Params.ValidateAgainstDefaultLayoutOnly = False
        Params.DimensionsRequiredForSearch = True
    End Sub
#End Region

    ''' <summary>
    ''' Default hook that keeps the given order by returning the same parameters object unchanged.
    ''' </summary>
    Public Overridable Function DefineOrderOfProductTreeNodes(ByVal args As OrderProductTreeNodesParams) As WeltaRia.OrderProductTreeNodesParams
        Return args
    End Function

#Region "Construction Methods"
    ''' <summary>
    ''' Enable customized Look construction for a customer.
    ''' </summary>
    ''' <param name="params">The construction parameters.</param>
    ''' <returns>The constructed Look.</returns>
    ''' <remarks>
    ''' Not to be called from a Look constructor, use VirtualConstruct instead.
    ''' Override to return a Look of a custom class.
    ''' </remarks>
    Public Overridable Function ConstructLook(params As ConstructLookParameters) As ALook(Of ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection)
        Return New PkLook(params)
    End Function
    ''' <summary>
    ''' Enable customized BaseLook construction for a customer.
    ''' </summary>
    ''' <param name="params">The construction parameters.</param>
    ''' <returns>The constructed BaseLook.</returns>
    ''' <remarks>
    ''' Not to be called from a BaseLook constructor, use VirtualConstruct instead.
    ''' Override to return a BaseLook of a custom class.
    ''' </remarks>
    Public Overridable Function ConstructBaseLook(params As ConstructBaseLookParameters) As ABaseLook
        Return New BaseLook(params)
    End Function
#End Region

End Class
