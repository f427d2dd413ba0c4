''' <summary>
''' Adjusts windowset setup and filters the product tree shown to the current user and client. Most
''' defaulting hooks only forward to the base class, while the layout hooks reorder sidelite
''' windows, convert product types and set GrowSize. ModifyProductTree runs a fixed pipeline on the
''' tree: translate names, remove nodes by an ID list or by attribute rows, append client-specific
''' branches, then apply text replacements. Nearly every lookup reads rows from an attributes table
''' through FillAttributeDataset, which caches each result in the shared PropertyBag under its SQL
''' text, so a query that is repeated against the same bag reuses its DataTable. The shared state
''' read throughout is clientInfo, UserObject, PropertyBag and the app config.
''' </summary>
Public Class WindowsetInitialSetup
    Inherits GeneratedScript_Defaulting


#Region "Layout Question Defaulting"

    ''' <summary>
    ''' The LayouQuestionDefaulting procedure is called
    ''' every time a layout question changes.
    ''' </summary>
    Public Overrides Sub LayoutQuestionDefaulting(ByVal windowset As AWindowset)
        ' No layout-question defaulting is added here, so every question change gets exactly the
        ' base behavior.
        MyBase.LayoutQuestionDefaulting(windowset)
    End Sub
#End Region

#Region "Layout Dimension Defaulting"

    ''' <summary>
    ''' Sets up default behavior where windowset is sized from answers
    ''' to windowset parameters.
    ''' </summary>
    Public Overrides Sub WindowsetDimensionDefaulting(ByVal windowset As AWindowset)

        ' Sizing of the windowset from its parameter answers is left entirely to the base
        ' implementation.
        MyBase.WindowsetDimensionDefaulting(windowset)

    End Sub

    ''' <summary>
    ''' Per-window dimension defaulting adds nothing beyond the base class.
    ''' </summary>
    Public Overrides Sub WindowDimensionDefaulting(ByVal window As AWindow)

        MyBase.WindowDimensionDefaulting(window)

    End Sub

    ''' <summary>
    ''' Per-window question defaulting also defers wholly to the base class.
    ''' </summary>
    Public Overrides Sub WindowQuestionDefaulting(ByVal window As AWindow)
        MyBase.WindowQuestionDefaulting(window)

    End Sub

#End Region
#Region "Layout Operation"
        Public Overrides sub BeforeWindowSetApplyLayoutChanges(ByVal windowset as AWindowSet)

            ' The base call runs first, so the swap and type conversion below act on whatever
            ' window list the base has already prepared.
            MyBase.BeforeWindowSetApplyLayoutChanges(windowset)

            ' Item returns Nothing when the question is absent, and in that case the window order
            ' is left alone.
            If not windowset.LayoutQuestions.Item("Sidelite Location") is Nothing Then
                ' With the answer "Right", windows [A, B] become [B, A]. Any other answer keeps
                ' the order. The swap assumes the windowset holds at least two windows.
                If windowset.LayoutQuestions.Item("Sidelite Location").CurrentAnswerBackendName = "Right" Then
                    Dim myTempWindow As Window = Windowset.Windows.Item(0)
                    Dim myTempWindow2 As Window = Windowset.Windows.Item(1)
                    Windowset.Windows.Item(0) = myTempWindow2
                    Windowset.Windows.Item(1) = myTempWindow
                End If
            End If

            ' The conversion runs after the swap, so every window with type 29 or 34 becomes 39
            ' whatever its position.
            For Each myWindow as Window in Windowset.Windows
                Select Case myWindow.ProductType
                    Case 29, 34         ' Convert Sidelite, TransomSidelite to Fix
                        myWindow.ProductType = 39
                End Select
            Next

        End sub

        Public Overrides Sub AfterWindowSetApplyLayoutChanges(ByVal windowset as AWindowSet)
            ' The scan stops at the first window whose type is in the list. GrowSize is only ever
            ' set to True here and never reset.
            For Each myWindow as Window in Windowset.Windows
                Select Case myWindow.ProductType
                Case 28, 30, 35, 36, 39      ' LM_SLIDER, LM_SINGLE_HUNG, LM_HOPPER,LM_AWNING,LM_FIX  : 2D Grow changes 
                    Windowset.GrowSize = True
                    exit for
                End Select
            Next

            ' The base call comes after the flag, so the base logic already sees GrowSize as True.
            MyBase.AfterWindowsetApplyLayoutChanges(windowset)
    End Sub

#End Region
#Region "Grille Methods"

    Public Overrides Sub GrilleAppInitialize(ByVal SourceGrilleApp As AGrilleApp)

        ' Grille application setup is inherited unchanged.
        MyBase.GrilleAppInitialize(SourceGrilleApp)

    End Sub
#End Region
#Region "Modify Product Tree"
    ''' <summary>
    ''' Returns the filtered tree. Each step replaces tree with its result, so the order matters:
    ''' translation, then removal by an ID list or by attribute, then client-group and external
    ''' removal, then appended client branches, then group and client text replacements.
    ''' </summary>
    Public Overrides Function ModifyProductTree(tree as Data.TreeNodeList, LowerWSID as Integer) as Data.TreeNodeList
        Dim AddList as String
        Dim TreeName as String
        Dim Dicobypass as Dictionary(Of String, String)
        Dim DicAddManuf as Dictionary(Of String, String)
        Dim ManufDico As System.Collections.Generic.KeyValuePair(Of String, String)
        Dim Internal as Boolean
        Dim myDCItem as Object
        ' "143" is used as the attribute table ID for the "All" removal below. The variable is
        ' reused later to hold the client group name read from ExtraField(5).
        TreeName = "143"

        ' A Nothing tree is returned untouched, and no lookups are made.
        If tree is Nothing Then
        Else

            Dim bypassFilter As Boolean = False
            ' bypassFilter becomes True only for a fixed set of user names while the connection
            ' string contains the test marker. It only skips the "All" removal further down.
            If ParadigmPlusAppConfig IsNot Nothing AndAlso UserObject IsNot Nothing AndAlso UserObject.UserName IsNot Nothing Then
                If UserObject.UserName.ToUpper() = "DEVUSERA" Or UserObject.UserName.ToUpper() = "DEVUSERB" Or UserObject.UserName.ToUpper() = "DEVUSERC" Or UserObject.UserName.ToUpper() = "DEVUSERD" Or UserObject.UserName.ToUpper() = "DEVUSERE" Or UserObject.UserName.ToUpper() = "DEVUSERF" Then
                    If ParadigmPlusAppConfig.CenterpointConnectionString.ToUpper.Contains("WTSTEST") Then
                        bypassFilter = True
                    End If
                End If
            End If

            ' -- French Translation 
            If CommonConstants.IsFrenchClient(Nothing, Nothing) Then
                ' ------ Client Set Up Language in French 
                tree = ProductTreeTranslator(tree)
            Else
                ' Translation happens when the client is flagged French, or when the culture name
                ' starts with "fr" (for example "fr-CA"), or when the two-letter ISO language is
                ' "FR". The first check that matches wins.
                If Threading.Thread.CurrentThread.CurrentCulture.Name.StartsWith("fr") Then
                    tree = ProductTreeTranslator(tree)
                Else
                    If Threading.Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName.ToString.ToUpper = "FR" Then
                        tree = ProductTreeTranslator(tree)
                    End If
                End If
            End If

            ' Fresh dictionaries are created on each call. The loaders fill them with
            ' Dictionary.Add, which throws if the table returns the same key twice.
            Dicobypass = New Dictionary(Of String,string)
            DicAddManuf = new Dictionary (Of String,string)

            ' Rows with attr1 'Add' and attr2 'Manuf' give IDs (the keys) that internal users are
            ' allowed to keep, even when those IDs appear in the client's list.
            ProductTreeFilter_LoadManufDictionnary("Add", DicAddManuf)

            'end translation +manuf

            Internal = ProductTreeIsInternalUser()

            If clientInfo IsNot nothing then
                ' ExtraField(22) holds a comma-separated list of node IDs. Despite the variable
                ' name, ChainsawByID removes these IDs from the tree.
                AddList = clientInfo.ExtraField(22)
                If AddList <> "" Then
                    ' 64 is always appended, so that ID is removed along with the client's own
                    ' list.
                    addlist = addList & ",64"                        'add the Manufacturer option in the list to check

                    If Internal = True Then
                        'Clean the AddList to be used 
                        myDCItem = "|" & addList.Replace(",","|") & "|"
                        For Each ManufDico in DicAddManuf
                            If myDCItem.Contains ("|" & ManufDico.Key & "|") = True Then
                                myDCItem = myDCItem.Replace("|" & ManufDico.Key & "|","|")
                            End If
                        Next

                        ' This collapses doubled pipes, for example ones left by empty entries
                        ' such as "5,,7".
                        myDCItem=myDCItem.Replace ("||","|")
                        If myDCItem.StartsWith("|") = True then
                            ' Removes one leading pipe so that the split in ChainsawByID does not
                            ' produce an empty entry.
                            myDCItem = Right(myDCItem, Len(myDCItem) - 1)
                        End If
                        If myDCItem.EndsWith("|") then
                            myDCItem = Left(myDCItem, Len(myDCItem) - 1)
                        End If
                        ' The list goes back to commas, because ProductTreeChainsawByID splits on
                        ' ",".
                        AddList = myDCItem.Replace("|", ",")
                    End If

                    ' Removes any node, at any depth, whose ID is in the list.
                    tree = ProductTreeChainsawByID(tree, AddList)
                Else
                    If bypassFilter = False Then
                        ' With no client list, nodes flagged under "All"/"All" are removed
                        ' instead, unless bypassFilter is set.
                        tree = ProductTreeBucheronByID("All", "All", tree, TreeName)
                    End If
                End If

                ' The bypass dictionary maps a search text to a replacement that must not be
                ' applied for this client. It is consulted by ProductTreeIdentityChanger.
                ProductTreeFilter_LoadBypassDictionnary(clientInfo.IntegrationID, Dicobypass)
                TreeName = clientinfo.ExtraField(5)

                If TreeName <> "" Then
                    ' Removes the nodes flagged for the client's group, read from ExtraField(5).
                    tree = ProductTreeBucheronByID("Client Group", TreeName, tree, "143")
                End If
                If Internal = False Then
                    ' External users, meaning those who are not Manufacturer, also lose the nodes
                    ' flagged "External All".
                    tree = ProductTreeBucheronByID("External All", "All", tree, "143")
                End If

                If clientInfo IsNot Nothing AndAlso clientInfo.IntegrationID IsNot Nothing Then
                    ' Client branches are appended after all the removals, so none of the removal
                    ' passes above touch them. They are also not translated, since translation ran
                    ' earlier.
                    tree = ProductTreeHugger(clientInfo.IntegrationID, tree)
                End If

                If TreeName <> "" Then
                    ' Group-level text replacements run first. The client-level replacements below
                    ' then operate on the already renamed text.
                    tree = ProductTreeIdentityChanger(TreeName, Tree, "143", Dicobypass)
                End If

            End If

            ' This check sits outside the clientInfo block, so it repeats the null guard itself.
            If clientInfo IsNot Nothing AndAlso clientInfo.IntegrationID <> "" Then
                tree = ProductTreeIdentityChanger(clientInfo.IntegrationID, tree, "143", Dicobypass)
            End If

        End If
        Return tree
    End Function

    ''' <summary>
    ''' Translates the top-level normal nodes and their direct children, but not deeper levels. Any
    ''' exception is swallowed, and the tree is returned with whatever translations were already
    ''' applied.
    ''' </summary>
    Private Function ProductTreeTranslator(tree As Data.TreeNodeList) As Data.TreeNodeList
        Try
            'Lookup the tree Node translations
            Dim SQL As String = "select ID,NAME from TreeTranslations order by ID  "
            Dim DT As DataTable = Nothing
            ' The translation rows are read through the cache, so repeated calls in the same bag
            ' do not query again.
            FillAttributeDataset(SQL, DT)

            Dim FR As New List(Of KeyValuePair(Of String, String))
            If DT IsNot Nothing Then
                For Each DR As DataRow In DT.Rows
                    FR.Add(New KeyValuePair(Of String, String)(DR(0).ToString, DR(1).ToString))
                Next
            End If

            For i As Integer = 0 To tree.Count - 1
                If tree(i).GetType Is GetType(Data.NormalTreeNode) Then

                    ' IDs are compared as strings against the first column of the translation
                    ' table.
                    Dim loc As Integer = ProductTreeFindID(FR, tree(i).ID.ToString)
                    If loc >= 0 Then

                        tree(i).DisplayName = FR.Item(loc).Value
                        ' Each translation row is consumed once. A later node with the same ID
                        ' finds no match and keeps its name, and the list gets shorter, which
                        ' speeds up later searches.
                        FR.RemoveAt(loc)
                    End If

                    If DirectCast(tree(i), Data.NormalTreeNode).Children IsNot Nothing Then
                        For j As Integer = 0 To DirectCast(tree(i), Data.NormalTreeNode).Children.Count - 1

                            loc = ProductTreeFindID(FR, DirectCast(tree(i), Data.NormalTreeNode).Children(j).ID.ToString)
                            If loc >= 0 Then
                                DirectCast(tree(i), Data.NormalTreeNode).Children(j).DisplayName = FR.Item(loc).Value
                                FR.RemoveAt(loc)
                            End If
                        Next
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

        Return tree
    End Function

    ''' <summary>
    ''' For each 'Add' row of the given group, Attr3 is the ID of a top-level Tree row (Parent = 0)
    ''' and AttrValue is a comma list of child IDs to leave out. The node is rebuilt with its
    ''' ordered children and windowset leaves, then placed by Position. Any exception stops the work
    ''' and returns the tree as it stands.
    ''' </summary>
    Private Function ProductTreeHugger(GroupName As String, tree As Data.TreeNodeList, Optional Position As Integer = -1) As Data.TreeNodeList
        Dim strSQL, bypasslist As String
        Dim DT1, DT2, DT3 As DataTable
        Dim row As DataRow
        Dim myNode, myChildNode As Data.NormalTreeNode
        Dim prof, subprofondeur As DataRow
        Try
            ' Single quotes in the group name are doubled so that the name stays inside the SQL
            ' string literal.
            strSQL = "SELECT Attr3, AttrValue  FROM Attributes WHERE GroupID = 143 and Attr1 = 'Add' and Attr2 = '" & GroupName.Replace("'", "''") & "'"
            DT1 = Nothing
            DT2 = Nothing
            DT3 = Nothing
            FillAttributeDataset(strSQL, DT1)
            If DT1 IsNot Nothing Then
                For Each row In DT1.Rows
                    ' Commas are wrapped around the list so that Contains matches whole IDs. For
                    ' example, "5,12" becomes ",5,12,": child 12 is skipped because ",12," is
                    ' found, while child 1 is kept because ",1," is not.
                    bypasslist = "," & row(1).ToString & ","
                    strSQL = "Select ID,Name, Icon, Treeorder from Tree where ID = " & row(0).ToString & " and Parent = 0"
                    FillAttributeDataset(strSQL, DT2)
                    If DT2 IsNot Nothing Then
                        myNode = New Data.NormalTreeNode()
                        For Each prof In DT2.Rows
                            myNode.ID = CInt(prof(0))
                            myNode.DisplayName = prof(1).ToString
                            ' Children come from Tree rows whose Parent is this node, in
                            ' treeOrder.
                            strSQL = "Select ID,Name, Icon, Treeorder from Tree where Parent = " & myNode.ID.ToString & " order by treeOrder"

                            FillAttributeDataset(strSQL, DT3)
                            If DT3 IsNot Nothing Then
                                myNode.Children = New ArrayList
                                For Each subprofondeur In DT3.Rows
                                    myChildNode = New Data.NormalTreeNode()
                                    If bypasslist.Contains("," & subprofondeur(0).ToString & ",") = False Then
                                        myChildNode.ID = CInt(subprofondeur(0))
                                        myChildNode.DisplayName = subprofondeur(1).ToString
                                        ProductTreeAddLeaves(myChildNode)
                                        myNode.Children.Add(myChildNode)
                                    End If
                                Next
                            End If
                            ' A Position of -1 (the default) appends. A position inside the list
                            ' inserts there. A position past the end also appends; for example, 7
                            ' in a 3-item tree appends.
                            If Position < 0 Then
                                tree.Add(myNode)
                            Else
                                If Position <= tree.Count - 1 Then
                                    tree.Insert(Position, myNode)
                                Else
                                    tree.Add(myNode)
                                End If
                            End If

                        Next
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
        Return tree

    End Function

    ''' <summary>
    ''' Adds windowset leaves to the node from the windowsets rows whose TreeID matches the node, in
    ''' fldorder. The display text comes from the third column (DispName), not from Name.
    ''' </summary>
    Private Sub ProductTreeAddLeaves(ByRef myNode As Data.NormalTreeNode)

        Dim DTW As DataTable
        Dim SQLW As String
        Dim myWB As Data.WindowSetTreeNode
        Dim myRow As DataRow
        ' Windowset IDs are wrapped in brackets so that "[37]" cannot match 3 or 371.
        Dim bypasslist As String = "[37]"                  ' List of aray treeID to not show on treenode

        If ParadigmPlusAppConfig IsNot Nothing AndAlso UserObject IsNot Nothing AndAlso UserObject.UserName IsNot Nothing Then
            If UserObject.UserName.ToUpper() = "DEVUSERA" Or UserObject.UserName.ToUpper() = "DEVUSERB" Or UserObject.UserName.ToUpper() = "DEVUSERC" Or UserObject.UserName.ToUpper() = "DEVUSERD" Or UserObject.UserName.ToUpper() = "DEVUSERE" Then
                If ParadigmPlusAppConfig.CenterpointConnectionString.ToUpper.Contains("WTSTEST") Then
                    ' The fixed user names on a test connection get an empty list, so every
                    ' windowset is shown.
                    bypasslist = ""
                End If
            End If
        End If

        DTW = Nothing
        SQLW = "Select windowsetid ,Name,  DispName from windowsets where TreeID = " & myNode.ID.ToString & " order by fldorder"

        FillAttributeDataset(SQLW, DTW)

        If DTW IsNot Nothing Then
            For Each myRow In DTW.Rows
                myWB = New Data.WindowSetTreeNode
                myWB.ID = CInt(myRow(0))
                myWB.DisplayName = myRow(2).ToString
                ' If the node has no Children list, no leaves are added at all.
                If myNode.Children IsNot Nothing Then
                    If bypasslist.Contains("[" & myWB.ID.ToString & "]") = True Then
                        Continue For
                    End If
                    myNode.Children.Add(myWB)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the index of the first pair whose key equals ID. It returns -1 when the list is
    ''' Nothing or has no match, because the function-name assignment is the fallback result.
    ''' </summary>
    Private Function ProductTreeFindID(ByVal list As List(Of System.Collections.Generic.KeyValuePair(Of String, String)), ByVal ID As String) As Integer
        ProductTreeFindID = -1

        If list IsNot Nothing Then
            For i As Integer = 0 To list.Count - 1
                If list.Item(i).key = ID Then
                    Return i
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Applies rows with attr2 = GroupName and attr3 = 'Replacement' as substring replacements.
    ''' attr1 is the search text and attrvalue is the new text. Only top-level display names are
    ''' changed, and rows are applied in table order, so a later row sees the results of earlier
    ''' ones.
    ''' </summary>
    Private Function ProductTreeIdentityChanger(GroupName As String, tree As Data.TreeNodeList, TableID As String, bypassDict As Dictionary(Of String, String)) As Data.TreeNodeList
        Dim strSQL As String
        Dim DT As DataTable
        Dim Bypass As Boolean
        ' The single quotes are doubled before the group name is embedded in the query.
        strSQL = "select attr1,attrvalue from attributes where groupid = 143 and attr2 = '" & Replace(GroupName, "'", "''") & "' and attr3 = 'Replacement'"

        DT = Nothing
        FillAttributeDataset(strSQL, DT)

        If DT IsNot Nothing Then
        For Each DR As DataRow In DT.Rows
            If DR Is Nothing = False Then
                For i As Integer = 0 To tree.Count - 1
                    Bypass = False
                    'find if the item should not be replaced
                    If bypassDict.ContainsKey(DR(0).ToString) = True Then
                        ' A replacement is skipped only when the bypass entry has the same search
                        ' text and the same replacement. For example, with the row ("A","B"), a
                        ' bypass of {"A":"B"} blocks it, but {"A":"C"} does not.
                        If bypassDict.Item(DR(0).ToString) = CStr(DR(1).ToString) Then
                            Bypass = True
                        End If
                    End If
                    'change the item
                    If Bypass = False Then
                        ' String.Replace changes every occurrence inside the name, not only a
                        ' whole-name match.
                        tree(i).DisplayName = tree(i).DisplayName.Replace(DR(0), DR(1))
                    End If
                Next
            End If
        Next
        End If

        Return tree
    End Function

    ''' <summary>
    ''' Removes a top-level node when LookupAttribute returns anything for its ID. A child is
    ''' removed only when the lookup result equals its display name, ignoring case. Any exception
    ''' ends the pass, and the tree is returned with the removals made so far.
    ''' </summary>
    Private Function ProductTreeBucheronByID(Attr1 As String, Attr2 As String, tree As Data.TreeNodeList, TableID As String) As Data.TreeNodeList
        ' Will check if the tis in the Attributes for the group ID 143 (Tree elements)
        Dim strsql As String
        Dim i, j As Integer
        Dim Bypass As Boolean
        Try
            i = 0
            j = 0
            Bypass = False
            ' Walking backward means RemoveAt does not shift the indexes that are still to be
            ' visited.
            For i = tree.Count - 1 To 0 Step -1
                Bypass = False
                strsql = DataAccess.LookupAttribute(Attr1, Attr2, CStr(tree(i).ID.ToString), TableID)           ' Check the node
                If strsql <> "" Then
                    tree.RemoveAt(i)
                    ' After a removal, tree(i) refers to the next node, which has already been
                    ' visited. Bypass stops that node from being checked again.
                    Bypass = True
                End If

                If Bypass = False AndAlso DirectCast(tree(i), Data.NormalTreeNode).Children IsNot Nothing AndAlso DirectCast(tree(i), Data.NormalTreeNode).Children.Count > 0 Then
                    ' Children are also walked backward, so removals do not skip a sibling.
                    For j = DirectCast(tree(i), Data.NormalTreeNode).Children.Count - 1 To 0 Step -1
                        strsql = DataAccess.LookupAttribute(Attr1, Attr2, CStr(DirectCast(tree(i), Data.NormalTreeNode).Children(j).ID.ToString), TableID)           ' Check the child node
                        If strsql <> "" Then
                            If DirectCast(tree(i), Data.NormalTreeNode).Children(j).DisplayName.ToUpper = strsql.ToUpper Then
                                DirectCast(tree(i), Data.NormalTreeNode).Children.RemoveAt(j)
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try

        Return tree

    End Function

    ''' <summary>
    ''' Splits the list on commas and makes one full pass over the tree per ID. Val turns each entry
    ''' into a number, and non-numeric text becomes 0. For "12,64", the first pass removes nodes
    ''' with ID 12 at any depth, and the second removes 64.
    ''' </summary>
    Private Function ProductTreeChainsawByID(tree As Data.TreeNodeList, FilterString As String) As Data.TreeNodeList
        ' Will exclude the nodes from the list
        Dim myArray() As String
        Dim i, j As Integer

        myArray = FilterString.Split(",")
        i = 0
        j = 0
        If myArray.Length > 0 Then
            For j = 0 To myArray.Length - 1
                ' Backward iteration keeps RemoveAt from skipping the next top-level node.
                For i = tree.Count - 1 To 0 Step -1
                    If tree(i).ID = Val(myArray(j)) Then ' if the node is in the list of names
                        tree.RemoveAt(i)                    ' Remove the parent node
                    Else
                        ' A node that does not match is searched recursively, so matching
                        ' descendants are removed without removing the parent.
                        ProductTreeChainsawWRRAAAAAAAAByID(tree(i), Val(myArray(j)))           ' Check the child node
                    End If

                Next

            Next
        End If
        Return tree

    End Function
    ''' <summary>
    ''' Removes every descendant whose ID matches, iterating backward. It does not descend into
    ''' windowset leaf nodes, since those have no children to search.
    ''' </summary>
    Private Sub ProductTreeChainsawWRRAAAAAAAAByID(ByRef mynode As Data.NormalTreeNode, IDtoFind As Integer)
        If mynode.Children IsNot Nothing Then
            For k As Integer = mynode.Children.Count - 1 To 0 Step -1
                If mynode.Children(k) IsNot Nothing Then
                    If mynode.Children(k).id = IDtoFind Then
                        mynode.Children.RemoveAt(k)
                    Else
                        If mynode.Children(k).GetType() Is GetType(Data.WindowSetTreeNode) Then
                        Else
                            ProductTreeChainsawWRRAAAAAAAAByID(DirectCast(mynode.Children(k), Data.NormalTreeNode), IDtoFind)
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Removes the images whose windowset ID appears as "[id]" in the removal list. For example,
    ''' ",[101],[205]" drops IDs 101 and 205 but keeps 10.
    ''' </summary>
    Public Overrides Function ModifyWindowSetImagesList(wsImages As Data.WindowSetImagesList, LowerWSID As Integer) As Data.WindowSetImagesList
        Dim RemoveList As String
        Dim bidlist As ArrayList
        Dim BeadList As New ArrayList
        Dim Removelist2 As New ArrayList

        RemoveList = ProductTreeFilter_BuildRemovalList(ProductTreeFilter_Option.WSID_Image, LowerWSID)
        bidlist = DataAccess.GetAllWindowsets()
        ' Matches are collected first and removed in a second loop, because removing from a list
        ' while enumerating it with For Each throws.
        For Each bid As Data.WindowSetImages In CType(wsImages, Collections.Generic.List(Of Data.WindowSetImages))
            If RemoveList.Contains("[" & bid.WindowSetID.ToString & "]") Then
                BeadList.Add(bid)
            End If
        Next
        For Each bd As Data.WindowSetImages In Beadlist
            wsImages.Remove(bd)
        Next

        Return wsImages
    End Function

    Public Function ProductTreeFilter_GetAttributeTableGroupID(ByVal ListType As ProductTreeFilter_Option) As String
        ' Always returns "143" for Tree_Node and "144" for any other option; the initial "00" is
        ' always overwritten.
        ProductTreeFilter_GetAttributeTableGroupID = "00"

        If ListType = ProductTreeFilter_Option.Tree_Node Then
            ProductTreeFilter_GetAttributeTableGroupID = "143"
        Else
            ProductTreeFilter_GetAttributeTableGroupID = "144"
        End If

    End Function
    ''' <summary>
    ''' Fills aDic from the 'Bypass' rows for the client, keyed by attr3. Duplicate keys throw from
    ''' Dictionary.Add.
    ''' </summary>
    Private Sub ProductTreeFilter_LoadBypassDictionnary(ClientID As String, ByRef aDic As Dictionary(Of String, String))

        Dim SQL As String = "select attr3, attrvalue from attributes where groupid = 143 and attr1 = 'Bypass' and attr2 = '" & Replace(clientID, "'", "''") & "'"
        Dim DT As DataTable = Nothing

        FillAttributeDataset(SQL, DT)

        If DT IsNot Nothing Then
            For Each DR As DataRow In DT.Rows
                aDic.Add(DR(0).ToString, DR(1).ToString)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Mode is embedded in the SQL without quote doubling, so it must not contain a single quote.
    ''' The only call passes "Add".
    ''' </summary>
    Private Sub ProductTreeFilter_LoadManufDictionnary(Mode As String, ByRef aDic As Dictionary(Of String, String))

        Dim SQL As String = "select attr3, attrvalue from attributes where groupid = 143 and attr1 = '" & Mode & "' and attr2 = 'Manuf'"
        Dim DT As DataTable = Nothing

        FillAttributeDataset(SQL, DT)

        If DT IsNot Nothing Then
            For Each DR As DataRow In DT.Rows
                aDic.Add(DR(0).ToString, DR(1).ToString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns ",[id],[id]..." built from attr3 of the 'Remove'/'Dev' rows, plus the
    ''' 'Remove'/'Manuf' rows for non-manufacturer users. It returns "" when the filter is bypassed.
    ''' </summary>
    Public Function ProductTreeFilter_BuildRemovalList(ByVal ListType As ProductTreeFilter_Option, ByVal LowerWSID As Integer) As String

        'Retrieve the list of windowset that member of the grille and must be excluded.
        Dim GetGrilleINFO As String
        Dim bypassFilter As Boolean = False
        ProductTreeFilter_BuildRemovalList = ""
        If ParadigmPlusAppConfig IsNot Nothing AndAlso UserObject IsNot Nothing Then
            If UserObject.UserName IsNot Nothing AndAlso (UserObject.UserName.ToUpper() = "DEVUSERA" Or UserObject.UserName.ToUpper() = "DEVUSERB" Or UserObject.UserName.ToUpper() = "DEVUSERC" Or UserObject.UserName.ToUpper() = "DEVUSERD" Or UserObject.UserName.ToUpper() = "DEVUSERE") Then
                If ParadigmPlusAppConfig.CenterpointConnectionString.ToUpper.Contains("WTSTEST") Then
                    bypassFilter = True
                End If
            End If
            ' Manufacturer users whose client IntegrationID is S0000 or S0001 also skip the
            ' filter.
            If bypassFilter = False AndAlso UserObject.Manufacturer Then
                If clientInfo IsNot Nothing AndAlso clientInfo.IntegrationID IsNot Nothing Then
                    If clientInfo.IntegrationID.ToUpper() = "S0000" Then
                        bypassFilter = True
                    ElseIf clientInfo.IntegrationID.ToUpper() = "S0001" Then
                        bypassFilter = True
                    End If
                End If
            End If
        End If

        If bypassFilter = False Then

            ' AND binds tighter than OR in SQL, so the final WHERE clause selects either the Dev
            ' rows or the Manuf rows.
            Dim ManufFilter As String = " or groupid = 143 and attr1 = 'Remove' and attr2 = 'Manuf'"
            GetGrilleINFO = "select attr3 from attributes where groupid = 143 and attr1 = 'Remove' and attr2 = 'Dev'"
            Try
                If UserObject IsNot Nothing AndAlso UserObject.Manufacturer Then
                    ManufFilter = ""
                End If
            Catch ex As Exception

            End Try

            GetGrilleINFO = GetGrilleINFO & ManufFilter

            Dim DT As DataTable
            DT = Nothing
            FillAttributeDataset(GetGrilleINFO, DT)

            If DT IsNot Nothing Then
                For Each ROW As DataRow In DT.Rows
                    ' Every ID is prefixed with a comma and bracketed, so the result starts with a
                    ' comma. For example, ",[101],[205]".
                    ProductTreeFilter_BuildRemovalList = ProductTreeFilter_BuildRemovalList & ",[" & ROW(0).ToString & "]"
                Next
            End If

        End If
    End Function

    ''' <summary>
    ''' Gathers attribute values from eight levels: all users, all external users, client, client
    ''' external, client user, user, client group and client group external. For each level it looks
    ''' up indexes 1, 2, 3 and so on until an empty result.
    ''' </summary>
    Public Function ProductTreeFilter_BuildRemovalList_OLD(ByVal ListType As ProductTreeFilter_Option, ByVal LowerWSID As Integer) As String()

        Dim ClientID As String
        Dim GroupName As String
        Dim UserName As String
        Dim AttrTableGroupID As String
        Dim ResultString() As String
        Dim myInteger As Integer
        Dim IsInternal As Boolean

        ClientID = ""
        GroupName = ""
        ' The array starts with one empty slot. The first hit fills it, and later hits grow the
        ' array, so no hits returns a single empty string.
        ReDim ResultString(0)

        If clientInfo IsNot Nothing Then
            If clientInfo.IntegrationID IsNot Nothing Then
                ClientID = clientInfo.IntegrationID
            End If

            ' Get client's Group trough clientextra field 05
            Dim Tempo As String = clientInfo.ExtraField(5)

            If Len(Tempo) > 0 Then
                GroupName = Tempo
            End If

        End If

        If UserObject IsNot Nothing AndAlso UserObject.UserName IsNot Nothing Then
            UserName = UserObject.UserName
        End If

        ' Check the UserType for Internal.
        IsInternal = ProductTreeIsInternalUser()
        AttrTableGroupID = ProductTreeFilter_GetAttributeTableGroupID(ListType)

        ' French cultures switch the lookup to attribute group "258", whatever the list type.
        If System.Threading.Thread.CurrentThread.CurrentCulture.Name.StartsWith("fr") Then
            AttrTableGroupID = "258"
        End If

        For myInteger = 1 To 8

            Dim myAttr1, myAttr2 As String
            Dim myIndex As Integer

            myAttr1 = Nothing
            myAttr2 = Nothing
            ' The index restarts at 1 for each level.
            myIndex = 1

            ' each loop will try to find filter from a specific level.
            Select Case myInteger
                Case 1      ' Try to find access for all users
                    myAttr1 = "All"
                    myAttr2 = "All"

                Case 2      ' Try to find access for all Extrernal
                    If IsInternal = False Then           'External Only
                        myAttr1 = "External All"
                        myAttr2 = "All"
                    End If

                Case 3      'Try to find access for the whole Client
                    If Len(ClientID) > 0 Then
                        myAttr1 = "Client"
                        myAttr2 = ClientID
                    End If

                Case 4      ' try to find access for Client External Only
                    If IsInternal = False Then
                        myAttr1 = "Client External"
                        ' If ClientID is empty, Len(myAttr2) is 0 and the check below skips this
                        ' level.
                        myAttr2 = ClientID
                    End If

                Case 5      ' Try to find access for Client User
                    If Len(ClientID) > 0 AndAlso Len(UserName) > 0 Then
                        myAttr1 = "Client User"
                        myAttr2 = ClientID & " / " & UserName
                    End If

                Case 6      ' Try to find access for for User
                    If Len(UserName) > 0 Then
                        myAttr1 = "User"
                        myAttr2 = UserName
                    End If

                Case 7      ' try to find access for Client group
                    If Len(GroupName) > 0 Then
                        myAttr1 = "Client Group"
                        myAttr2 = GroupName
                    End If

                Case 8      ' try to find access for Client group external
                    If Len(GroupName) > 0 AndAlso IsInternal = False Then
                        myAttr1 = "Client Group External"
                        myAttr2 = GroupName
                    End If
            End Select

            Dim Bypass As Boolean
            Bypass = False
            ' Len returns 0 for Nothing, so a level left unset is skipped. UserName is also safe
            ' here when UserObject is missing.
            If Len(myAttr1) > 0 AndAlso Len(myAttr2) > 0 Then
                While Bypass = False
                    Dim StrResult As String
                    StrResult = Nothing
                    ' if an access is found, add to list to show.
                    StrResult = DataAccess.LookupAttribute(myAttr1, myAttr2, CStr(myIndex), AttrTableGroupID)
                    If StrResult IsNot Nothing AndAlso Len(StrResult) > 0 Then
                        ' The array grows only when its last slot is already filled. For example,
                        ' hits "X" then "Y" give ["X","Y"], not ["", "X", "Y"].
                        If Len(ResultString(UBound(ResultString))) > 0 Then
                            ReDim Preserve ResultString(UBound(ResultString) + 1)
                        End If
                        ResultString(UBound(ResultString)) = StrResult
                    Else
                        Bypass = True
                    End If
                    myIndex += 1
                End While
            Else
                Bypass = True
            End If
        Next

        Return ResultString
    End Function
    ''' <summary>
    ''' Internal means UserObject.Manufacturer is True. With no user object, the result is external
    ''' (False).
    ''' </summary>
    Private Function ProductTreeIsInternalUser() As Boolean

        Dim Output As Boolean = False
        If UserObject IsNot Nothing AndAlso UserObject.Manufacturer Then
            Output = True
        End If

        Return Output
    End Function

#Region "RENAME SERIES"


    ''' <summary>
    ''' Renames top-level nodes whose display name exactly equals a series name. Pairs are applied
    ''' in list order, so a new name can be matched again by a later pair.
    ''' </summary>
    Private Sub RenameTreeNodes(ByRef tree As Data.TreeNodeList)
        Dim seriesNames As List(Of NameValue) = GetSeriesNames()

        For Each nv As NameValue In seriesNames
            For Each treeNode As Data.TreeNode In tree
                If treeNode.DisplayName = nv.Name Then treeNode.DisplayName = nv.Value
            Next
        Next
    End Sub

    ''' <summary>
    ''' Go through the attributes table and get a list of all Renamed Series 
    ''' </summary>
    ''' <returns>A List of NameValue where Name = Orginal series name and
    ''' Value = new name</returns>
    ''' <remarks>If attributes are set by Manufacturer, they will both
    ''' be returned (including the original name).  If set by Client or
    ''' user, they will replace the manufacturer name.</remarks>
    Public Function GetSeriesNames() As List(Of NameValue)
        ' The query ORs together Attr2 matches for the client group, the client name, "client /
        ' user" and the user, depending on which are non-empty. For example, with group "G",
        ' client "C1" and no user, the trailing " OR" is removed to give "( Attr2 = 'G' OR Attr2 =
        ' 'C1')".
        Dim attrTableGroupID As Integer = 143           'Hardcoding here instead of a query on the TreeName attribute group... 
        Dim SeriesNames As New List(Of NameValue)
        Dim ClientName As String = ""
        Dim ClientGroup As String = ""
        Dim ClientID As String = ""
        Dim strSQL As String
        If clientInfo IsNot Nothing Then
            ' Quotes are doubled before any value is embedded in the query.
            If clientInfo.ClientName IsNot Nothing Then ClientName = clientInfo.ClientName.Replace("'", "''")
            Dim Tempo As String = clientInfo.ExtraField(5)
            If Len(Tempo) > 0 Then
                ClientGroup = Tempo.Replace("'", "''")
            End If
            ClientID = clientInfo.IntegrationID
        End If
        Dim UserName As String = ""
        If UserObject IsNot Nothing AndAlso UserObject.UserName IsNot Nothing Then UserName = UserObject.UserName.Replace("'", "''")

        Dim DicoManuf As New Dictionary(Of String, String)
        If ClientID <> "" Then
            ' The client's bypass entries are reused here to drop series-name rows whose original
            ' name and new name match a bypass pair exactly.
            ProductTreeFilter_LoadBypassDictionnary(ClientID, DicoManuf)
        End If
        Dim IsInternal As Boolean
        IsInternal = ProductTreeIsInternalUser()

        ' With no group, client name or user, no query runs and an empty list is returned.
        If Len(ClientGroup) > 0 Or Len(ClientName) > 0 Or Len(UserName) > 0 Then
            strSQL = "SELECT Attr1, AttrValue FROM Attributes WHERE GroupID = " & attrTableGroupID & " AND Attr3 = 'Series Name' AND ("

            If Len(ClientGroup) > 0 Then strSQL &= " Attr2 = '" & ClientGroup & "' OR"

            If Len(ClientName) > 0 Then strSQL &= " Attr2 = '" & ClientName & "' OR"

            If Len(ClientName) > 0 AndAlso Len(UserName) > 0 Then strSQL &= " Attr2 = '" & ClientName & " / " & UserName & "' OR"

            If Len(UserName) > 0 Then strSQL &= " Attr2 = '" & UserName & "'"

            ' Mid is 1-based, so this keeps everything except the final three characters " OR".
            If strSQL.EndsWith(" OR") Then strSQL = Mid(strSQL, 1, Len(strSQL) - 3)

            strSQL &= ")"
            Dim DT As DataTable = Nothing
            FillAttributeDataset(strSQL, DT)
            If DT IsNot Nothing Then
                For Each DR As DataRow In DT.Rows
                    If DR IsNot Nothing AndAlso Len(DR.Item("Attr1").ToString) > 0 Then
                        Dim bfound As Boolean = False
                        If DicoManuf.ContainsKey(DR(0).ToString) = True Then
                            If DicoManuf.Item(DR(0).ToString) = CStr(DR(1).ToString) Then
                                bfound = True
                            End If
                        End If

                        If bfound = False Then
                            SeriesNames.Add(New NameValue(DR.Item("Attr1").ToString, DR.Item("AttrValue").ToString))
                        End If
                    End If
                Next
            End If
        End If
        Return SeriesNames
    End Function

    ''' <summary>
    ''' A pair is added only when both the original name and the new name are non-empty.
    ''' </summary>
    Private Sub AddSeriesName(ByRef rValues As List(Of NameValue), strOrigName As String, strNewName As String)
        If Len(strOrigName) > 0 AndAlso Len(strNewName) > 0 Then
            rValues.Add(New NameValue(strOrigName, strNewName))
        End If
    End Sub

#End Region


#End Region
#Region "Dataset Fill Replacement Code"
    ' Calls the PropertyBag class to get and fill in the datasets

    Private Sub FillAttributeDataset(ByVal strSQL As String, ByRef oDT As DataTable)
        ' The cache is checked first, keyed by the exact SQL text. A missing key and a stored
        ' Nothing look the same, so empty results are queried again on each call.
        Dim bWasNothing As Boolean
        bWasNothing = True
        Dim oTemp As Object
        oTemp = GetDataSet(strSQL)
        If Not IsNothing(oTemp) Then
            Try
                ' If the cached value is not a DataTable, the cast throws. The query then runs and
                ' overwrites that cache entry.
                oDT = CType(oTemp, DataTable)
                bWasNothing = False
            Catch ex As Exception
            End Try
        End If

        If bWasNothing = True Then
            ' Hook the Data Access up to the 
            ' VSA object so connections are handled properly
            Dim oPKDA As New PKDataAccess(Me)
            ' The query runs through PKDataAccess bound to this script object. Only the first
            ' returned table is used.
            Dim oDS As DataSet = oPKDA.ExecuteQuery(strSQL)
            If Not oDS Is Nothing Then
                If oDS.Tables.Count > 0 Then
                    ' When no table comes back, oDT keeps the value the caller passed in, which is
                    ' Nothing at every call site.
                    oDT = oDS.Tables(0)
                End If
            End If

            ' The result is stored, or replaced, under the SQL text, so later identical queries
            ' read from the bag.
            AddToPropertyBag(PropertyBag, strSQL, oDT)
        End If

    End Sub

    Private Function GetDataSet(ByVal Model As String) As Object
        Dim rValue As Object
        ' Returns Nothing when the key is absent, because the Hashtable indexer returns Nothing
        ' for missing keys.
        rValue = FindProperty(CType(PropertyBag, Hashtable), Model)
        Return rValue
    End Function

#End Region

#Region "Initialize windowset"
    ''' <summary>
    ''' Runs after the base initialization, so a French culture can override the group name the base
    ''' set.
    ''' </summary>
    Public Overrides Sub BeforeWindowSetInitialize(ByVal windowset As AWindowset)

        'Called before the windowset is completely initialized.
        MyBase.BeforeWindowSetInitialize(windowset)

        ' Any culture whose name starts with "fr" (for example "fr-FR" or "fr-CA") is placed in
        ' the "French" group.
        If Threading.Thread.CurrentThread.CurrentCulture.Name.ToString.StartsWith("fr") Then
            windowset.GroupName = "French"
        End If

    End Sub

#End Region
#Region "PropertyBag - Add Not Exists"
    Public Sub AddToPropertyBag(ByVal APropertyBag As Hashtable, ByVal Key As Object, ByVal Value As Object)
        ' Updates the value when the key exists and adds it otherwise, so repeated SQL keys never
        ' throw.
        If APropertyBag.Contains(Key) Then
            APropertyBag.Item(Key) = Value
        Else
            APropertyBag.Add(Key, Value)
        End If
    End Sub
#End Region

#Region "PropertyBag - Find"
    ''' <summary>
    ''' Returns Nothing when the bag itself is Nothing or the key is missing. The return type is
    ''' implicitly Object.
    ''' </summary>
    Public Function FindProperty(ByVal APropertyBag As Hashtable, ByVal FindKey As Object)
        'Use FindProperty for normal property bag find
        If Not IsNothing(APropertyBag) Then
            ' For readabilty
            FindProperty = APropertyBag.Item(FindKey)
        End If
    End Function
#End Region


    ''' <summary>
    ''' Selects which list the product tree filter works on.
    ''' </summary>
    Public Enum ProductTreeFilter_Option
        ''' <summary>
        ''' WSID_Image is 0 and Tree_Node is 1. GetAttributeTableGroupID maps Tree_Node to "143" and
        ''' every other value to "144".
        ''' </summary>
        WSID_Image
        Tree_Node
    End Enum

End Class
