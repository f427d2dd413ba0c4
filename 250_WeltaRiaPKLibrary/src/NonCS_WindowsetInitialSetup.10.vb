Imports System.Xml

Partial Public Class NonCS_WindowsetInitialSetup
    Inherits VSAPKLibrary

#Region "PK Harness"

    Public Overridable Function LoadWindowsetPKSerialization(ByVal windowset As AWindowset,
                                                             ByVal windowsetnode As System.Xml.XmlNode) _
        As String
        EdsAdpTransomFiltering(windowset)
        If UseEdsAdp(windowset) Then
            ' The group loader checks only whether this key is present, not its value. When it
            ' is present, the loader removes it and calls FillWindowsWrap on the windowset. So
            ' the key acts as a one-shot flag that must survive until the window group is
            ' loaded.
            windowset.PropertyBag("BeforeWindowSetFillWindowsSkip_" + windowset.ID.ToString()) = Nothing
        End If
        Select Case windowset.ProductType
            ' These door types skip the stack and skywall mull rebuild and the UncompressedADP
            ' load. Their ADPs are assigned from the windows' existing ADPs instead.
            Case ProductTypes.StileAndRailSingleDoor7, ProductTypes.StileAndRailSinglePair7,
                 ProductTypes.DecorativeGlassSingleDoor7, ProductTypes.DecorativeGlassSinglePair7,
                 ProductTypes.StileAndRailSidelite7
                StileRailLoadWindowsetPKSerialization(windowset, windowsetnode)
            Case Else

                Select Case windowset.ProductConfiguration
                    Case ProductConfigurations.Stack
                        ' The mull list must be rebuilt before SetStackWindowMulls indexes
                        ' into it. FindMatchingMulls then runs against the rebuilt list.
                        ApplyStackConfigurationMulls(windowset)
                        SetStackWindowMulls(windowset)
                        Dim mullsnode As XmlNode = windowsetnode.SelectSingleNode("mulls")
                        If mullsnode IsNot Nothing Then
                            FindMatchingMulls(windowset, mullsnode)
                        End If

                    Case ProductConfigurations.SkyWall
                        SkywallUnit.ApplyMulls(windowset)
                        SkywallUnit.SetWindowMulls(windowset)
                        Dim mullsnode As XmlNode = windowsetnode.SelectSingleNode("mulls")
                        If mullsnode IsNot Nothing Then
                            FindMatchingMulls(windowset, mullsnode)
                        End If
                End Select

                Dim dataNode As XmlNode = windowsetnode.SelectSingleNode("UncompressedADP")
                If dataNode IsNot Nothing Then
                    Dim xmlDocument As New XmlDocument
                    Dim readerNode As XmlNode
                    ' With no resolver, LoadXml does not fetch external DTDs or entities that
                    ' the stored ADP XML refers to.
                    xmlDocument.XmlResolver = Nothing
                    ' LoadXml throws XmlException if InnerXml is empty or is not a single
                    ' well-formed root element.
                    xmlDocument.LoadXml(dataNode.InnerXml)
                    readerNode = xmlDocument.DocumentElement

                    'Load the XML information into a new ADP
                    Dim newADP As AAdvacnedDrawingParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(readerNode, False)

                    If newADP IsNot Nothing Then
                        windowset.ADP = newADP

                        'Add in event handlers to the sync ADP and the child ADPs
                        AddBaseSyncADPEventHandlers(newADP)
                        newADP.AssignedWindowset = windowset

                        AddSyncADPEventHandlers(newADP)

                        'Handle the assignment of ADPs to the assigned window since they are now saved in the .pk file.
                        Dim allWindows() As AWindow = GetAllWindowObjects(windowset)
                        Dim allADPs() As AAdvacnedDrawingParametric = newADP.GetAllChildADPs

                        'Try to synchronize what ADPs are assigned to what window since they are stored in the pk file
                        For Each adp As AAdvacnedDrawingParametric In allADPs
                            ' Guid.Empty marks an ADP with no window. Only the first window
                            ' with a matching BackendID receives it.
                            If adp.AssignedWindowID <> Guid.Empty Then
                                For Each window As AWindow In allWindows
                                    If adp.AssignedWindowID = window.BackendID Then
                                        window.ADP = adp

                                        AddBaseSyncADPEventHandlers(adp)
                                        adp.AssignedWindow = window
                                        AddSyncADPEventHandlers(adp)

                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If

        End Select
        ' Always returns an empty string. Results are delivered through the windowset, its
        ' windows and its mulls.
        Return ""
    End Function

    Protected Function StileRailLoadWindowsetPKSerialization(ByVal windowset As AWindowset,
                                                             ByVal windowsetnode As XmlNode) As String
        ' When SetParentWindowsetOnLoad is set, nothing is loaded here. ParadigmPlusAppConfig
        ' must be a ParadigmPlusAppConfig, because TryCast otherwise gives Nothing and reading
        ' the property throws.
        If TryCast(Me.ParadigmPlusAppConfig, ParadigmPlusAppConfig).SetParentWindowsetOnLoad Then
        Else
            Dim windows() As AWindow = GetAllWindowObjects(windowset)
            Dim stileandrailADP As StileAndRailDoorSystem = Nothing

            'Find the top level ADP
            For Each win As AWindow In windows
                ' Only the first DoorSystem window supplies the top-level ADP. If that ADP is
                ' not a StileAndRailDoorSystem, no child ADPs are assigned.
                If win.SubUnitType = SubUnitTypes.DoorSystem Then
                    stileandrailADP = TryCast(win.ADP, StileAndRailDoorSystem)
                    Exit For
                End If
            Next

            If Not IsNothing(stileandrailADP) Then
                'Add Event Handlers to the ADP
                LibraryObject.RunPKLibraryClassFunction(210,
                                                        "WindowQuestionFiltering",
                                                        "AddADPEventHandler", New Object() {stileandrailADP})

                LoadSerializationAssignStileRailADPs(stileandrailADP, windows)
            End If
        End If
        Return ""
    End Function

    Public Overridable Function LoadWindowGroupPKSerialization(ByVal windowgroup As AWindowGroup,
                                                               ByVal windowgroupnode As XmlNode) As String


        Dim dataNode As XmlNode = windowgroupnode.SelectSingleNode("UncompressedADP")
        ' Empty or whitespace-only content is skipped because LoadXml would throw on it. The
        ' windowset loop below still runs either way.
        If dataNode IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(dataNode.InnerXml) Then
            Dim xmlDocument As New XmlDocument
            Dim readerNode As XmlNode
            xmlDocument.XmlResolver = Nothing
            xmlDocument.LoadXml(dataNode.InnerXml)
            readerNode = xmlDocument.DocumentElement

            'Load the XML information into a new ADP
            windowgroup.ADP = AAdvacnedDrawingParametric.GetADPFromSerialization(readerNode, False)

            Dim groupManger As AADPGroupManager = TryCast(windowgroup.ADP, AADPGroupManager)
            ' Recalculate runs only when the group manages sizing but has no sizing manager
            ' yet.
            If groupManger IsNot Nothing AndAlso groupManger.ManageSizing AndAlso
               groupManger.SizingManager Is Nothing Then
                CType(groupManger, AAdvacnedDrawingParametric).Recalculate()
            End If

            ' Assignments and handlers must be in place before the sunroom recalculation and
            ' the dimension filtering that follow.
            RegisterADPAssignments(windowgroup)

            If LibraryObject.InSunRoomConfigurator Then
                Dim OverallADP As SunroomOverallGrid = TryCast(windowgroup.ADP, SunroomOverallGrid)
                If OverallADP IsNot Nothing Then
                    OverallADP.Recalculate()
                End If
            End If
            LibraryObject.RunPKLibraryClassFunction(215,
                                                    "WindowDimensionLogic",
                                                    "StandardConfigurationDimensionFiltering",
                                                    New Object() {windowgroup})


        End If

        For Each ws As AWindowset In windowgroup.WindowSets
            Dim nameBeforeWindowSetFillWindowsSkip As String = "BeforeWindowSetFillWindowsSkip_" +
                                                               ws.ID.ToString
            ' A key left by LoadWindowsetPKSerialization causes exactly one FillWindowsWrap
            ' per windowset. Removing the key first keeps a second group load from refilling
            ' the windows again.
            If ws.PropertyBag.ContainsKey(nameBeforeWindowSetFillWindowsSkip) Then
                ws.PropertyBag.Remove(nameBeforeWindowSetFillWindowsSkip)
                ws.FillWindowsWrap()
            End If
        Next

        Return ""
    End Function

    Public Overridable Function LoadMullPKSerialization(ByVal SourceMull As Mull,
                                                        ByVal MullNode As XmlNode) As String
        Dim TopLevelADPNode As XmlNode
        TopLevelADPNode = MullNode.SelectSingleNode("UncompressedADP")
        If TopLevelADPNode IsNot Nothing Then
            Dim TopLevelXMLDocument As New XmlDocument
            TopLevelXMLDocument.XmlResolver = Nothing
            TopLevelXMLDocument.LoadXml(TopLevelADPNode.InnerXml)
            Dim TopLevelADP As AAdvacnedDrawingParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(
                                                                TopLevelXMLDocument.DocumentElement, False)

            If TopLevelADP IsNot Nothing Then
                SourceMull.ADP = TopLevelADP

                AddBaseSyncADPEventHandlers(TopLevelADP)

                'Update the parent child and sibling relationships
                '   This is done for ADPs that have child ADPs

                TopLevelADP.AssignedMull = SourceMull
                AddSyncADPEventHandlers(TopLevelADP)
            End If
        End If
        Return ""
    End Function

#End Region

    Private Sub LoadSerializationAssignStileRailADPs(topLevelADP As AAdvacnedDrawingParametric,
                                                     windows() As AWindow)
        Dim ChildADPs() As AAdvacnedDrawingParametric = topLevelADP.GetAllChildADPs

        ' Each window takes the first child ADP whose AssignedWindowID equals its BackendID.
        For Each win As AWindow In windows
            For Each adp As AAdvacnedDrawingParametric In ChildADPs
                If adp.AssignedWindowID = win.BackendID Then
                    adp.AssignedWindow = win
                    win.ADP = adp
                    'Add Event Handlers to the ADP
                    LibraryObject.RunPKLibraryClassFunction(210,
                                                            "WindowQuestionFiltering",
                                                            "AddADPEventHandler", New Object() {adp})

                    Exit For
                End If
            Next
        Next
    End Sub

    Protected Sub RegisterADPAssignments(ByVal SourceWindowGroup As AWindowGroup)
        Dim TopLevelADP As AAdvacnedDrawingParametric
        Dim ChildADPs() As AAdvacnedDrawingParametric

        If SourceWindowGroup.ADP Is Nothing Then
        Else
            TopLevelADP = CType(SourceWindowGroup.ADP, AAdvacnedDrawingParametric)

            Dim AllWindowSets() As AWindowset = Nothing
            Dim AllWindowsInWindowGroup() As AWindow = GetAllWindowObjects(SourceWindowGroup)
            Dim AllMullsInWindowGroup() As Mull = Nothing
            ' The Mulls In Window Group check did not take into account the fact that the mulls could be in the windowsets as well.
            ' Brings the inconsistency of load in the program. We need to fix this for both PK or THC by checking either the mulls in window set or window group does not
            ' matter where - just find the mulls.
            ChildADPs = TopLevelADP.GetChildADPs(True)
            ' With zero windowsets this gives an empty array, not Nothing, so the check at 261
            ' still passes.
            AllWindowSets = New AWindowset(SourceWindowGroup.WindowSets.Count - 1) {}
            For i As Integer = 0 To SourceWindowGroup.WindowSets.Count - 1
                AllWindowSets(i) = SourceWindowGroup.WindowSets(i)
            Next
            ' When WSMullsInWindowGroup is False, mulls are gathered from the group and from
            ' every windowset, so child ADPs stored against windowset mulls can still be
            ' matched.
            If SourceWindowGroup.WSMullsInWindowGroup Then
                AllMullsInWindowGroup = New Mull(SourceWindowGroup.mulls.Count - 1) {}
                For i As Integer = 0 To SourceWindowGroup.mulls.Count - 1
                    AllMullsInWindowGroup(i) = SourceWindowGroup.mulls(i)
                Next
            Else
                Dim TempList As New List(Of Mull)
                For Each Mullerup As Mull In SourceWindowGroup.mulls
                    TempList.Add(Mullerup)
                Next
                For Each WindowSetter As AWindowset In SourceWindowGroup.WindowSets
                    For Each Mullerup As Mull In WindowSetter.mulls
                        TempList.Add(Mullerup)
                    Next
                Next

                AllMullsInWindowGroup = TempList.ToArray
            End If

            SourceWindowGroup.ADP = TopLevelADP

            'Add the sync ADP event handlers
            AddBaseSyncADPEventHandlers(TopLevelADP)
            TopLevelADP.AssignedWindowGroup = SourceWindowGroup
            AddSyncADPEventHandlers(TopLevelADP)

            If AllWindowsInWindowGroup IsNot Nothing AndAlso AllWindowSets IsNot Nothing AndAlso
               AllMullsInWindowGroup IsNot Nothing AndAlso
               ChildADPs IsNot Nothing Then
                '   Add the ADPs to the appropriate collections for ADPs and windows and mulls and windows.
                '   This also adds event handlers for the child ADPs
                '   Where the issue still lies is we really don't want to have to decode the ADP name every time.
                '   Probably a little bit better to go with ordering, but redefining the concept of where ADPs are
                '   Relative to the window
                Dim ADPRegSettings As New ADPRegisterReferencesSettings
                ' The settings are filled with every child ADP before any of them is
                ' registered, so each RegisterReferences call can see all its siblings.
                ADPRegSettings.ADPs.AddRange(ChildADPs)

                ' Matching runs in a fixed order: windowset first, then window, then mull.
                ' NeedsAssignment becomes True on the first match, which skips the later
                ' stages, so a child ADP is attached to at most one object.
                For Each ChildADP As AAdvacnedDrawingParametric In ChildADPs
                    Dim NeedsAssignment As Boolean = False

                    If Not NeedsAssignment Then
                        If ChildADP.AssignedWindowsetID <> Guid.Empty Then
                            'Match a Window Set
                            For Each WindowSetter As AWindowset In AllWindowSets
                                If ChildADP.AssignedWindowsetID = WindowSetter.BackendID Then
                                    WindowSetter.ADP = ChildADP
                                    AddBaseSyncADPEventHandlers(ChildADP)
                                    ChildADP.AssignedWindowset = WindowSetter
                                    AddSyncADPEventHandlers(ChildADP)
                                    NeedsAssignment = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If Not NeedsAssignment Then
                        If ChildADP.AssignedWindowID <> Guid.Empty Then
                            'Match a Window
                            For Each WindowFinder As AWindow In AllWindowsInWindowGroup
                                If ChildADP.AssignedWindowID = WindowFinder.BackendID Then
                                    WindowFinder.ADP = ChildADP
                                    AddBaseSyncADPEventHandlers(ChildADP)
                                    ChildADP.AssignedWindow = WindowFinder
                                    AddSyncADPEventHandlers(ChildADP)
                                    NeedsAssignment = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    'I know I'm gonna get jerked around for doing this for
                    'the sunroom, but I really need this for the sill for market
                    'segments.  Basically, this is the best place for this code.
                    If Not NeedsAssignment Then
                        If ChildADP.AssignedMullID <> Guid.Empty Then
                            'Match a Mull
                            For Each Mullfinder As Mull In AllMullsInWindowGroup
                                If ChildADP.AssignedMullID = Mullfinder.MullID Then
                                    ' We would not want a true multi segmented mull to be in one group or more window set
                                    ' So, We need to check first is this a sunroom config - if not set the adp only to the first 
                                    ' segment of the mull found.
                                    If Mullfinder.ADP Is Nothing OrElse LibraryObject.InSunRoomConfigurator Then
                                        Mullfinder.ADP = ChildADP
                                    Else
                                        Dim multipleSegs As ASegmentedMullADP
                                        multipleSegs = CType(Mullfinder.ADP, ASegmentedMullADP)
                                        'Setup mullADP.Segments in order of imported/location.
                                        multipleSegs.InsertSegmentInOrder(CType(ChildADP, AMullSegmentADP))
                                    End If

                                    AddBaseSyncADPEventHandlers(ChildADP)
                                    ChildADP.AssignedMull = Mullfinder
                                    AddSyncADPEventHandlers(ChildADP)
                                    NeedsAssignment = True
                                    Exit For
                                End If
                            Next

                        End If
                    End If

                    '       Now that the ADP has been assigned, run the routine set up to get the sub references
                    '       of the ADPs and their child relationships stored, such as sappers for instance.
                    '       Nothing should be left at this point if the copy was made by reference meaning that if it
                    '       did not get matched to an object it was never linked to a chidlren's relationship.  It should
                    '       be assigned to something
                    ChildADP.RegisterReferences(ADPRegSettings)
                Next
            End If

            '   Sets up the glass lists. This may not work for the sun room...
            Dim AllWindows As New List(Of AWindow)

            For Each WindowFinder As AWindow In AllWindowsInWindowGroup
                If WindowFinder.SubUnitType = SubUnitTypes.ParentWindow Then
                    AllWindows.Add(WindowFinder)
                End If
            Next

            For Each ParentWindow As AWindow In AllWindows
                Dim GlassList As New ArrayList
                For Each WindowFinder As AWindow In GetAllSubUnits(ParentWindow, SubUnitTypes.ChildWindow)
                    ' IsParentWindow is True only when the window's own parent is a
                    ' ChildWindow, which means the window is nested one level deeper.
                    Dim IsParentWindow As Boolean = If(Not WindowFinder.ParentWindow Is Nothing AndAlso
                                                       WindowFinder.ParentWindow.SubUnitType =
                                                       SubUnitTypes.
                                                           ChildWindow,
                                                       True, False)
                    ' Glass from windows that are not nested is collected and later moved onto
                    ' the parent window.
                    If Not IsParentWindow Then
                        'The structure may need to be seen post load.  It is not set correctly.
                        GlassList.AddRange(WindowFinder.glass)
                    Else
                        ' A nested window synced at Sizing level gets its glass regenerated
                        ' from its ADP. That ADP must be an AGlassParametric, or CType throws.
                        If IsWindowADPSynced(WindowFinder, ADPSyncLevels.Sizing) Then
                            WindowFinder.glass.Clear()
                            WindowFinder.glass.Add(CType(WindowFinder.ADP, AGlassParametric).GenerateZALDETIAGlass)
                        End If
                    End If

                    '   Clear the window's glass if this is a sync window and clear the glass so it can be re-generated by the sync again
                    '   Right now we are using the lists to try to preserve all the glass in case it was altered by the user, which it never is
                    '   Which is what this check is for.  Later we can always use the stretch code to see if anything hits a certain point
                    '   141D if this needs to be the same we need to add the irregular piece to the list and remove the piece in the rect
                    '   Then it would look identical.  For now we just persist the glass until there is a solution to 151D since the code
                    '   in that instance throughout the editor is trying to remove all the glass pieces

                Next
                ' A parent window's glass is replaced only when something was collected. With
                ' an empty list, its existing glass is kept.
                If GlassList.Count > 0 Then
                    '   Set this under the assumption the window group is in the column definition
                    ParentWindow.glass.Clear()
                    ParentWindow.glass.AddRange(GlassList)
                End If
            Next
        End If
    End Sub

    Public Overridable Function GetSideliteProductType(ByVal DoorType As ProductTypes) As ProductTypes
        ' Example: PatioInswingPairTransom maps to PatioInswingSidelite.
        Select Case DoorType
            Case ProductTypes.ActivePassiveSingleDoor, ProductTypes.ActivePassivePairDoor,
                 ProductTypes.ActivePassiveDoubleDoor
                Return ProductTypes.ActivePassiveSidelite
            Case ProductTypes.FixedSingleDoor, ProductTypes.FixedPairDoor,
                 ProductTypes.FixedSingleDoorTransom, ProductTypes.FixedPairDoorTransom
                Return ProductTypes.FixedSidelite
            Case ProductTypes.StileAndRailSingleDoor, ProductTypes.StileAndRailSinglePair,
                 ProductTypes.DecorativeGlassSingleDoor, ProductTypes.DecorativeGlassSinglePair
                Return ProductTypes.StileAndRailSidelite
            Case ProductTypes.StileAndRailSingleDoor7, ProductTypes.StileAndRailSinglePair7,
                 ProductTypes.DecorativeGlassSingleDoor7, ProductTypes.DecorativeGlassSinglePair7
                Return ProductTypes.StileAndRailSidelite7
            Case ProductTypes.PatioInswingSingleDoor, ProductTypes.PatioInswingPair,
                 ProductTypes.PatioInswingSingleDoorTransom, ProductTypes.PatioInswingPairTransom
                Return ProductTypes.PatioInswingSidelite
            Case ProductTypes.FittingSingleDoor
                Return ProductTypes.FittingSingleSidelite
            Case ProductTypes.MultiSlideSingleDoor, ProductTypes.MultiSlidePair,
                 ProductTypes.MultiSlideSingleDoorTransom, ProductTypes.MultiSlidePairTransom
                Return ProductTypes.MultiSlideSidelite
            Case ProductTypes.Variable
                Return ProductTypes.VariableSidelite
            Case ProductTypes.PatioOutswingSingleDoor, ProductTypes.PatioOutswingPair,
                 ProductTypes.PatioOutswingSingleDoorTransom, ProductTypes.PatioOutswingPairTransom
                Return ProductTypes.PatioOutswingSidelite
            Case ProductTypes.PivotSingleDoor, ProductTypes.PivotPair,
                 ProductTypes.PivotSingleDoorTransom, ProductTypes.PivotPairTransom
                Return ProductTypes.PivotSidelite
            Case ProductTypes.BifoldSingleDoor, ProductTypes.BifoldPair,
                 ProductTypes.BifoldSingleDoorTransom, ProductTypes.BifoldPairTransom
                Return ProductTypes.BifoldSidelite
            Case ProductTypes.LiftSlideSingleDoor, ProductTypes.LiftSlidePair,
                 ProductTypes.LiftSlideSingleDoorTransom, ProductTypes.LiftSlidePairTransom
                Return ProductTypes.LiftSlideSidelite
            ' Types with no mapping, including every sidelite type, return the enum value 0
            ' rather than throwing. Callers must check for it.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Throws ArgumentNullException for Nothing. Any other windowset gives -1 unless a derived
    ''' class overrides this.
    ''' </summary>
    Public Overridable Function GetMappedWID(ByVal windowset As AWindowset) As Integer
        If windowset Is Nothing Then
            Throw New ArgumentNullException
        End If

        Return -1
    End Function

#Region "Run PK Library Routine"

    ''' <summary>
    ''' Throws a standard PK error when LibraryObject is Nothing instead of skipping the call.
    ''' </summary>
    Private Sub RunPKLibraryRoutine(ByVal PKLibraryID As Integer, ByVal ClassName As String,
                                    ByVal RoutineName As String, ByVal ParamArray RoutineParameters() As Object)
        If Not IsNothing(LibraryObject) Then
            LibraryObject.RunPKLibraryClassFunction(PKLibraryID, ClassName, RoutineName, RoutineParameters)
        Else
            Throw GenerateStandardPKError("Library Object does not exists.  This is required to call a PK " &
                                          "Library routine.")
        End If
    End Sub

#End Region

#Region "Sync ADP Event Handler Subs"

    Public Sub AddADPEventHandler(ByVal sourceAdp As AAdvacnedDrawingParametric)
        RunPKLibraryRoutine(210, "WindowQuestionFiltering",
                            "AddADPEventHandler", sourceAdp)
    End Sub

    ''' <summary>
    ''' Unlike AddBaseSyncADPEventHandlers, this also attaches drawing handlers from library 220
    ''' and dimension handlers from library 215.
    ''' </summary>
    Public Sub AddSyncADPEventHandlers(ByVal sourceAdp As AAdvacnedDrawingParametric)
        RunPKLibraryRoutine(210, "WindowQuestionFiltering",
                            "AddSyncADPEventHandlers", sourceAdp)
        AddAdpDrawingEventHandlers(sourceAdp)
        AddAdpDimensionEventHandlers(sourceAdp)
    End Sub

    Public Sub AddBaseSyncADPEventHandlers(ByVal sourceAdp As AAdvacnedDrawingParametric)
        RunPKLibraryRoutine(210, "WindowQuestionFiltering",
                            "AddBaseSyncADPEventHandlers", sourceAdp)
    End Sub

    Private Sub AddAdpDrawingEventHandlers(ByVal sourceAdp As AAdvacnedDrawingParametric)
        RunPKLibraryRoutine(220, "WindowDrawing", "AddAdpEventHandlers",
                            sourceAdp)
    End Sub

    Private Sub AddAdpDimensionEventHandlers(ByVal sourceAdp As AAdvacnedDrawingParametric)
        RunPKLibraryRoutine(215, "WindowDimensionLogic",
                            "AddAdpDimensionLogicHandlers", sourceAdp)
    End Sub

#End Region

    Private Sub SetStackWindowMulls(ByVal windowset As AWindowset)
        For Each wndw As AWindow In windowset.Windows
            ' The helper runs once per grid position, so a window that covers several
            ' positions is added to the mull window lists once for each position. The mull
            ' properties are also overwritten once for each position.
            For Each GridPos As GridPosition In wndw.GridPositions
                SetStackWindowMulls(wndw, windowset, GridPos.Column, GridPos.Row)
            Next
        Next

    End Sub

    Private Sub SetStackWindowMulls(ByRef oWindow As AWindow, ByRef windowset As AWindowset, ByRef iColumn As Integer,
                                    ByRef iRow As Integer)
        Dim VerticalMulls As New MullList
        Dim HorizontalMulls As New MullList
        Dim tempMull As Mull
        Dim VerticalMullIndex As Integer
        Dim VerticalMullAboveIndex As Integer
        Dim HorizontalMullIndex As Integer
        Dim HorizontalMullLeftIndex As Integer

        ' The names run crosswise: VerticalMulls collects Horizontal-orientation mulls, which
        ' separate rows, and HorizontalMulls collects Vertical-orientation mulls, which
        ' separate columns.
        For Each tempMull In windowset.mulls
            Select Case tempMull.MullOrientation
                Case MullOrientations.Horizontal
                    VerticalMulls.Add(tempMull)
                Case MullOrientations.Vertical
                    HorizontalMulls.Add(tempMull)
            End Select
        Next

        ' If the set has no Horizontal-orientation mulls, the row links are left untouched.
        ' The same holds for column links at 529 when there are no Vertical-orientation mulls.
        If VerticalMulls.Count > 0 Then
            ' Example with NumberHigh = 3 at row 1, column 0: this is a middle window, so
            ' BottomMull is item 0 and TopMull is item 1. Each column holds NumberHigh - 1
            ' items, so row 0 links only to item iColumn * (NumberHigh - 1) + iRow, and the
            ' last row links only to the item before it.
            VerticalMullIndex = iColumn * (windowset.NumberHigh - 1) + iRow
            VerticalMullAboveIndex = VerticalMullIndex - 1
            If iRow = 0 Then 'top window
                oWindow.TopMull = VerticalMulls.Item(VerticalMullIndex)
                VerticalMulls.Item(VerticalMullIndex).BottomWindows.Add(oWindow)
            ElseIf iRow = windowset.NumberHigh - 1 Then 'bottom window
                oWindow.BottomMull = VerticalMulls.Item(VerticalMullAboveIndex)
                VerticalMulls.Item(VerticalMullAboveIndex).TopWindows.Add(oWindow)
            Else 'middle windows
                oWindow.BottomMull = VerticalMulls.Item(VerticalMullAboveIndex)
                VerticalMulls.Item(VerticalMullAboveIndex).TopWindows.Add(oWindow)
                oWindow.TopMull = VerticalMulls.Item(VerticalMullIndex)
                VerticalMulls.Item(VerticalMullIndex).BottomWindows.Add(oWindow)
            End If
        End If
        If HorizontalMulls.Count > 0 Then
            ' Column links depend only on iColumn. Example with NumberWide = 3 at column 1:
            ' LeftMull is item 0 and RightMull is item 1.
            HorizontalMullIndex = iColumn
            HorizontalMullLeftIndex = HorizontalMullIndex - 1
            If iColumn = 0 Then 'far left window
                oWindow.RightMull = HorizontalMulls.Item(HorizontalMullIndex)
                HorizontalMulls.Item(HorizontalMullIndex).LeftWindows.Add(oWindow)
            ElseIf iColumn = windowset.NumberWide - 1 Then 'far right window
                oWindow.LeftMull = HorizontalMulls.Item(HorizontalMullLeftIndex)
                HorizontalMulls.Item(HorizontalMullLeftIndex).RightWindows.Add(oWindow)
            Else 'middle windows
                oWindow.LeftMull = HorizontalMulls.Item(HorizontalMullLeftIndex)
                HorizontalMulls.Item(HorizontalMullLeftIndex).RightWindows.Add(oWindow)
                oWindow.RightMull = HorizontalMulls.Item(HorizontalMullIndex)
                HorizontalMulls.Item(HorizontalMullIndex).LeftWindows.Add(oWindow)
            End If
        End If

    End Sub

    Private Sub ApplyStackConfigurationMulls(ByVal windowset As AWindowset)
        Dim tempMull As Mull = Nothing
        windowset.mulls.Clear()
        ' The previous mull list is cleared and then replaced. Everything in windowset.mulls
        ' after this point comes from the data access calls.
        windowset.mulls = CType(windowset.DataAccess.GetWindowSetVMulls(windowset.WSID, windowset.NumberWide, 1), MullList)
        ' This adds NumberWide * (NumberHigh - 1) horizontal mulls after the vertical ones.
        ' For example, 2 wide by 3 high adds 4. A single-high set adds none.
        For w As Integer = 0 To windowset.NumberWide - 1 'vertical mulls
            For H As Integer = 0 To windowset.NumberHigh - 2 'horizontal mulls
                tempMull = CType(windowset.DataAccess.GetWindowSetHMull(windowset.WSID), Mull)
                windowset.mulls.Add(tempMull)
            Next
        Next

    End Sub
End Class
