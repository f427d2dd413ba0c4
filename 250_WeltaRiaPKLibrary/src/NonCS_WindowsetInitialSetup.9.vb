Imports WeltaRia

Partial Public Class NonCS_WindowsetInitialSetup
    Inherits WeltaRia.VSAPKLibrary

#Region "Window Creation Methods"
    ''' <summary>
    ''' In general, returns True if the NonCS should create something under a window
    ''' on the windowset's standard product subunit. 
    ''' </summary>
    ''' <param name="windowset">
    ''' The window to which possible subunits would be added.
    ''' Note that the window may be an unconfigured window, and it may not yet be
    ''' placed in a windowset/window hierarchy.
    ''' </param>
    Protected Overridable Function CreateLegacyWindowsetSubUnits(ByVal windowset As WeltaRia.AWindowset) As Boolean
        'Get a complete picture of the window template.
        Dim wtcWindow As New WindowTemplateCombo( _
            windowset.SeriesID, windowset.ProductType, windowset.Shape, windowset.BaseProductType, _
            windowset.ProductConfiguration)
        Return CreateLegacyWindowSubUnits(wtcWindow)
    End Function

    ''' <summary>
    ''' In general, returns True if the NonCS should create something under a window
    ''' on the windowset's standard product subunit. 
    ''' </summary>
    ''' <param name="windowgroup">
    ''' The window to which possible subunits would be added.
    ''' Note that the window may be an unconfigured window, and it may not yet be
    ''' placed in a windowset/window hierarchy.
    ''' </param>
    Protected Overridable Function CreateLegacyWindowGroupSubUnits(ByVal windowgroup As WeltaRia.AWindowGroup) As Boolean
        'Note: the sub window units are created when a ccustom window group is added via the
        'AddWindowGroup API (in the ADD_WINDOW_GROUP function). This has the window group sub
        'units created immediately.
        Return True
    End Function

    ''' <summary>
    ''' Every non-null combo yields True. The product type and EDS checks only return sooner with
    ''' the same result.
    ''' </summary>
    Private Function CreateLegacyWindowSubUnits(ByVal wtc As WindowTemplateCombo) As Boolean
        'unconfigured windows can get here
        If wtc Is Nothing Then
            Return False
        End If

        'Make sure sub units function copied during "CopyUnconfiguredFields" works as expected
        Select Case wtc.ProductType
            Case ProductTypes.SingleArchStileRail, ProductTypes.DoubleArchStileRail, _
                  ProductTypes.LeftSideArchStileRail, ProductTypes.RightSideArchStileRail, _
                  ProductTypes.QuadArchStileRail
                Return True
        End Select

        If UseEdsAdpAsDoor(wtc) OrElse UseEdsAdpAsTransom(wtc) Then
            Return True
        End If

        Return True
    End Function

    ''' <summary>
    ''' The template is built from the same windowset fields as in CreateLegacyWindowsetSubUnits.
    ''' </summary>
    Private Function UseEdsAdp(ByVal windowset As WeltaRia.AWindowset) As Boolean
        'Get a complete picture of the window template.
        Dim wtcWindow As New WindowTemplateCombo( _
            windowset.SeriesID, windowset.ProductType, windowset.Shape, windowset.BaseProductType, _
            windowset.ProductConfiguration)

        Dim bUseEdsAdp As Boolean = UseEdsAdpAsDoor(wtcWindow) OrElse UseEdsAdpAsTransom(wtcWindow)
        Return bUseEdsAdp
    End Function

#Region " EDS ADP Methods"
    ''' <summary>
    ''' The base class never uses an EDS ADP as a door. Overrides decide.
    ''' </summary>
    Protected Overridable Function UseEdsAdpAsDoor(ByVal wtc As WindowTemplateCombo) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The base class never uses an EDS ADP as a transom. Overrides decide.
    ''' </summary>
    Protected Overridable Function UseEdsAdpAsTransom(ByVal wtc As WindowTemplateCombo) As Boolean
        Return False
    End Function

#End Region 'EDS ADP Methods

#End Region 'Window Creation Methods

#Region "Layout"
    ''' <summary>Starts off the window layout update</summary>
    ''' <param name="window">The window to update</param>
    Public Function UpdateSubUnitLayout(ByVal window As WeltaRia.AWindow) As Boolean
        ' The root context has no ParentContext, so top-level new subunits never find an inherited
        ' answer source.
        Return UpdateSubUnitLayout(window, New SubUnitUpdateLayoutContext(LibraryObject))
    End Function

    ''' <summary>Updates the layout of the subunits of the window as necessary, recursively on the whole tree</summary>
    ''' <param name="window">The window to update</param>
    ''' <param name="PreviousContext">Rendering context for previously done related work</param>
    ''' <returns>Whether the layout of anything (this window or any descendant) changed</returns>
    Protected Overridable Function UpdateSubUnitLayout(ByVal window As WeltaRia.AWindow, ByVal PreviousContext As SubUnitUpdateLayoutContext) As Boolean
        Dim bRet As Boolean = False
        'We can only proceed if we know the configuration of the parent windowset
        Dim bCanCreate As Boolean = If(window.ParentWindowset IsNot Nothing AndAlso CreateLegacyWindowSubUnits(window.ParentWindowset, window), True, False)
        ' When any condition fails, nothing is changed, children are not visited, and False is
        ' returned.
        If Not IsNothing(window.CurrentTemplates) And Not IsNothing(window.ParentWindowset) And bCanCreate Then
            Dim lstSUT As New List(Of WeltaRia.SubUnitTypes) 'of the sub-units of this window, those types to create
            lstSUT = GetSubUnitTypesToCreate(window)

            ' Each type is added once as a dictionary key, so GetSubUnitTypesToCreate must not
            ' return a type twice.
            Dim dicSUT As New Dictionary(Of WeltaRia.SubUnitTypes, SubunitUpdateLayoutTypeInfo)(lstSUT.Count)  'Information about each type
            Dim UpdateLayoutContext As New SubUnitUpdateLayoutContext(LibraryObject)
            UpdateLayoutContext.InfoPerType = dicSUT
            UpdateLayoutContext.TypesToCreate = lstSUT
            UpdateLayoutContext.ParentContext = PreviousContext 'Link to the work that was done earlier in the chain, further up the tree from here

            'First we want to figure out if we actually have to add or remove any windows, so we do
            'a quick pass over the types of units on this window. If everything matches up we don't want to 
            'do major cleanup, we'll just fall back to calling update recursively on each child.
            Dim TypeMatchesExactly As Boolean = True
            For Each eType As WeltaRia.SubUnitTypes In lstSUT
                Dim tinfo As New SubunitUpdateLayoutTypeInfo
                dicSUT.Add(eType, tinfo)
                ' bShow starts as True, and its value after the call applies to every subunit of
                ' this type.
                Dim bShow As Boolean = True
                tinfo.NewNames = GetSubUnitNames(window.ParentWindowset, window, eType, bShow)
                tinfo.NewShownSeparate = bShow
                ' The slot array holds one entry per new name. With zero names the upper bound is
                ' -1, so the array is empty and every old subunit of this type stays unclaimed.
                tinfo.NewSubUnits = New WeltaRia.AWindow(tinfo.NewNames.Length - 1) {}
                tinfo.OldSubUnits = window.SubUnits.GetByType(eType)
                ' The match is positional: both the count and the name at each index must agree. A
                ' reordering of the same names therefore counts as a mismatch and takes the full
                ' rebuild path.
                If tinfo.OldSubUnits.Count = tinfo.NewNames.Length Then
                    'Same runtime length
                    'Now check to see if the array slots are all the same
                    For n As Integer = 0 To tinfo.OldSubUnits.Count - 1
                        If Not tinfo.OldSubUnits.Item(n).SubUnitName = tinfo.NewNames(n) Then
                            'different slots, something in this case isn't lining up
                            TypeMatchesExactly = False
                            Exit For
                        End If
                    Next n
                Else
                    'different array length, aren't lining up
                    TypeMatchesExactly = False
                End If
            Next eType

            ' The fast path leaves SubUnits untouched and passes a context whose Added and Removed
            ' lists are empty. Children at the next level then have nothing removed here to copy
            ' from.
            If TypeMatchesExactly Then
                'The types and names match exactly, so we won't do any adding or removing
                'So just call update recursively without reconfiguring
                For Each subunit As WeltaRia.AWindow In window.SubUnits
                    ' The non-short-circuit Or still recurses into every subunit after bRet has
                    ' become True.
                    bRet = Me.UpdateSubUnitLayout(subunit, UpdateLayoutContext) Or bRet
                Next subunit
                Return bRet
            End If

            '============================================================================================
            'There is something to add/remove, so let's start creating and removing subunits to bring
            'layout up to date, step by step

            'For each subunit type, we need to create any new subunits desired for this part.
            For Each eType As WeltaRia.SubUnitTypes In lstSUT
                Dim tinfo As SubunitUpdateLayoutTypeInfo = dicSUT.Item(eType)

                'Prep a list of old subunits which we're going to 'recycle' by either renaming or moving to a 
                'new place in the hierarchy
                Dim oldUnclaimed As New List(Of WeltaRia.AWindow)(tinfo.OldSubUnits.Count)
                For Each oldSU As WeltaRia.AWindow In tinfo.OldSubUnits
                    oldUnclaimed.Add(oldSU)
                Next oldSU

                'Reuse old subunits whose names line up with the new names
                For n As Integer = tinfo.NewNames.Length - 1 To 0 Step -1 'Go backwards because as we remove we move things forward in the array
                    For nTry As Integer = oldUnclaimed.Count - 1 To 0 Step -1 'try reusing old windows; same order wouldn't make sense here so we use backwards too in case needed below
                        If oldUnclaimed(nTry).SubUnitName = tinfo.NewNames(n) Then
                            'It lines up, keep this window for a reuse
                            tinfo.NewSubUnits(n) = oldUnclaimed(nTry)
                            tinfo.NewSubUnits(n).SubUnitShownSeparate = tinfo.NewShownSeparate
                            oldUnclaimed.RemoveAt(nTry)
                            Exit For
                        End If
                    Next nTry
                Next n

                'Check and see if there are old windows we don't know what to do with. This could happen if, e.g.,
                'we somehow had more similar windows than we expect in this place.
                Dim bIsADPManagedSubunitType As Boolean = (eType = SubUnitTypes.SnRConfigurationPanel)
                ' Configuration panel subunits are never renamed into other slots. Their leftovers
                ' go straight to the Removed list below.
                If bIsADPManagedSubunitType = False AndAlso oldUnclaimed.Count <> 0 Then
                    'Last try is to reuse old insight windows of the right sub-unit type
                    Dim nNewId As Integer = 0
                    ' Old subunits that matched no name are renamed into the empty slots. The last
                    ' unclaimed one goes to the first empty slot, and nNewId never moves back. For
                    ' example, with new names A,B,C and unclaimed old X,Y, Y becomes A in slot 0,
                    ' X becomes B in slot 1, and slot 2 is left for a fresh window.
                    For nOldId As Integer = oldUnclaimed.Count - 1 To 0 Step -1
                        While nNewId < tinfo.NewSubUnits.Length AndAlso Not tinfo.NewSubUnits(nNewId) Is Nothing
                            nNewId += 1
                        End While
                        If nNewId < tinfo.NewSubUnits.Length AndAlso tinfo.NewSubUnits(nNewId) Is Nothing Then
                            Dim subunitw As WeltaRia.AWindow = oldUnclaimed(nOldId)
                            subunitw.SubUnitName = tinfo.NewNames(nNewId)
                            subunitw.SubUnitShownSeparate = tinfo.NewShownSeparate
                            tinfo.NewSubUnits(nNewId) = subunitw
                            oldUnclaimed.RemoveAt(nOldId)
                        Else
                            'There are still old sub unit windows but we have no place for them. Leave them for now.
                            Exit For
                        End If
                    Next nOldId
                End If

                'Old subunit windows that are no longer needed are noted in the context as removed, so
                'their information can be restored to a new window if it is needed again.
                UpdateLayoutContext.Removed.AddRange(oldUnclaimed)
            Next eType

            'Create new windows for the subunit slots that could not be filled by old windows
            For Each eType As WeltaRia.SubUnitTypes In lstSUT
                Dim tinfo As SubunitUpdateLayoutTypeInfo = dicSUT.Item(eType)
                Dim wtcSubUnit As WindowTemplateCombo = Nothing
                For n As Integer = 0 To tinfo.NewSubUnits.Length - 1
                    If tinfo.NewSubUnits(n) Is Nothing Then
                        ' The template combo is built once per type and shared by all new subunits
                        ' of that type. It is not built at all when every slot was filled by
                        ' reuse.
                        If wtcSubUnit Is Nothing Then
                            wtcSubUnit = New WindowTemplateCombo(window.CurrentTemplates, eType)
                            Dim lstBreakout As New List(Of WeltaRia.SubUnitTypes)
                            lstBreakout = GetSubUnitTypesToBreakout(window.ParentWindowset, wtcSubUnit)
                            wtcSubUnit = New WindowTemplateCombo(wtcSubUnit, lstBreakout)
                        End If
                        Dim newSubUnit As WeltaRia.AWindow = CType(DataAccess.GetWindow(1, window.ParentWindowset, wtcSubUnit), WeltaRia.AWindow)
                        newSubUnit.SubUnitShownSeparate = tinfo.NewShownSeparate
                        newSubUnit.SubUnitName = tinfo.NewNames(n)
                        Select Case window.SubUnitType
                            Case SubUnitTypes.SnRConfigurationPanel
                                Select Case newSubUnit.SubUnitType
                                    Case SubUnitTypes.CustomIntermediateRail
                                        ' Only a standard configuration panel parent hands rail
                                        ' ADPs to new rail windows. Each rail ADP is linked both
                                        ' ways, so later new rails skip it. A rail created when no
                                        ' unassigned rail ADP is left gets no ADP.
                                        If Not IsNothing(window.ADP) AndAlso TypeOf window.ADP Is SnRConfigurationPanelParametric AndAlso CType(window.ADP, SnRConfigurationPanelParametric).SnRConfigurationType = SnRConfigurationPanelParametric.SnRConfigurationTypes.Standard Then
                                            'Assign the first intermediate rail ADP that has no window yet to the new rail window
                                            For Each railADP As SnRIntermediateRailParametric In CType(window.ADP, SnRConfigurationPanelParametric).IntermediateItems
                                                If railADP.AssignedWindow Is Nothing Then
                                                    newSubUnit.ADP = railADP
                                                    railADP.AssignedWindow = newSubUnit
                                                    ' The filtering update runs only after the ADP is
                                                    ' attached to the new rail window.
                                                    LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "UpdateWindow", New Object() {newSubUnit})
                                                    Exit For
                                                End If
                                            Next railADP
                                        End If
                                End Select
                        End Select
                        tinfo.NewSubUnits(n) = newSubUnit
                        UpdateLayoutContext.Added.Add(newSubUnit)
                    End If
                Next n
            Next eType

            'Move the new subunits into the parent window
            window.SubUnits.Clear()
            bRet = True
            ' The list is rebuilt grouped in lstSUT type order, and by new-name order within each
            ' type. A subunit of a type not in lstSUT, or an old one left unplaced, is no longer
            ' in SubUnits after this. It survives only in the context's Removed list.
            For Each eType As WeltaRia.SubUnitTypes In lstSUT
                Dim tinfo As SubunitUpdateLayoutTypeInfo = dicSUT.Item(eType)
                window.SubUnits.AddRange(tinfo.NewSubUnits)
            Next eType

            'Set up defaults and answers for each newly added subunit
            For Each subunit As WeltaRia.AWindow In UpdateLayoutContext.Added
                WindowDimensionDefaulting(subunit, False)
                WindowQuestionDefaulting(subunit, False)
                SharedLibrary.QnAHelpers.ValidateAllQuestions(subunit, False)
                SetNewSubUnitAnswers(subunit, UpdateLayoutContext)
            Next subunit

            ' The recursion covers reused and new subunits alike, passing this level's context as
            ' the parent of the next.
            For Each subunit As WeltaRia.AWindow In window.SubUnits
                'Recurse update layout down the tree
                bRet = Me.UpdateSubUnitLayout(subunit, UpdateLayoutContext) Or bRet
            Next subunit
        End If
        Return bRet

    End Function

    ''' <summary>Sets any initial value for a window that was just created to preserve the structure of the windowset</summary>
    ''' <param name="subunit">The subunit to be updated</param>
    Protected Overridable Sub SetNewSubUnitAnswers(ByVal subunit As WeltaRia.AWindow, ByVal oContext As SubUnitUpdateLayoutContext)
        Dim eAnswer As WeltaRia.AWindow = Nothing 'Defines the window who's answers we will use.
        Dim eType As WeltaRia.SubUnitTypes = subunit.SubUnitType
        Dim strName As String = subunit.SubUnitName
        Dim skip As New List(Of String)(2)

        'figure out if this is something we should copy from something removed in a previous window
        If oContext.ParentContext IsNot Nothing Then
            'Locate the window the parent was copied from, and use its subunit of the same type and name
            Dim ParentCopiedfrom As WeltaRia.AWindow = Nothing
            ' If the parent was itself given answers from another window, this subunit copies from
            ' that window's subunit of the same type and name. That source takes priority over
            ' every type-specific source below.
            oContext.ParentContext.CopiedFrom.TryGetValue(subunit.ParentWindow, ParentCopiedfrom)
            If ParentCopiedfrom IsNot Nothing Then
                eAnswer = ParentCopiedfrom.SubUnits.FindOneByName(eType, strName, True)
            End If
        End If

        Select Case eType
            Case SubUnitTypes.Panel, SubUnitTypes.Glass
                If eAnswer Is Nothing Then
                    ' Panels and glass next try the windows removed at this level. Failing that,
                    ' they walk up the ancestors, passing each level the ID of the level searched
                    ' just before.
                    eAnswer = oContext.Removed.BreadthFirstSearch(eType)
                End If
                Dim ProgramCheck As List(Of Guid)
                Dim curParentWindow As WeltaRia.AWindow = subunit.ParentWindow
                ProgramCheck = oContext.AddedIDs
                'Walk up the tree until an appropriate information source is found
                While eAnswer Is Nothing AndAlso curParentWindow IsNot Nothing
                    eAnswer = curParentWindow.SubUnits.BreadthFirstSearch(eType, ProgramCheck)
                    ProgramCheck.Clear()
                    ProgramCheck.Add(curParentWindow.ID)
                    curParentWindow = curParentWindow.ParentWindow
                End While

            ' Left and right stiles receive answers only through the inherited source found above.
            Case SubUnitTypes.LeftStile

            Case SubUnitTypes.RightStile

            ' Without an inherited source, a new rail copies the rail just before it under the
            ' same parent. For example, a third rail copies the second. The first rail, at index
            ' 0, gets nothing here.
            Case SubUnitTypes.CustomIntermediateRail
                If eAnswer Is Nothing Then
                    'Copy from the previous rail of the same parent
                    Dim nIndex As Integer
                    Dim lstSiblings As WeltaRia.WindowList = subunit.ParentWindow.SubUnits.GetByType(eType)
                    nIndex = lstSiblings.IndexOf(subunit)
                    If nIndex > 0 Then
                        eAnswer = lstSiblings(nIndex - 1)
                    End If
                End If

            Case SubUnitTypes.CustomIntermediateStile
                Dim ProgramCheck As List(Of Guid)
                Dim curParentWindow As WeltaRia.AWindow
                If eAnswer Is Nothing And subunit.ParentWindow.SubUnitType = SubUnitTypes.SnRConfigurationPanel Then
                    Dim bOldRails, bOldStiles, bNewRails, bNewStiles As Boolean
                    ' InfoPerType is indexed directly, so both the rail and the stile types must
                    ' be among the types created under this parent. The info describes the
                    ' siblings of the new stile, before and after the update.
                    Dim railInfo As SubunitUpdateLayoutTypeInfo = oContext.InfoPerType(SubUnitTypes.CustomIntermediateRail)
                    Dim stileInfo As SubunitUpdateLayoutTypeInfo = oContext.InfoPerType(SubUnitTypes.CustomIntermediateStile)
                    bOldRails = railInfo.OldSubUnits.Count > 0
                    bNewRails = railInfo.NewNames.Length > 0
                    bOldStiles = stileInfo.OldSubUnits.Count > 0
                    bNewStiles = stileInfo.NewNames.Length > 0
                    'If the rails were all removed, look for the stile in the removed configuration panel
                    If eAnswer Is Nothing AndAlso (bOldRails And Not bNewRails) Then
                        Dim removedConfigWindow As WeltaRia.AWindow = oContext.Removed.FindOneByType(SubUnitTypes.SnRConfigurationPanel, False)
                        If removedConfigWindow IsNot Nothing Then
                            eAnswer = removedConfigWindow.SubUnits.FindOneByName(eType, strName, True)
                        End If
                    End If
                End If
                curParentWindow = subunit.ParentWindow
                ProgramCheck = oContext.AddedIDs
                While eAnswer Is Nothing AndAlso curParentWindow IsNot Nothing
                    eAnswer = curParentWindow.SubUnits.BreadthFirstSearch(eType, ProgramCheck)
                    ProgramCheck.Clear()
                    ProgramCheck.Add(curParentWindow.ID)
                    curParentWindow = curParentWindow.ParentWindow
                End While

            ' Top and bottom rails search only their own siblings, never higher ancestors.
            Case SubUnitTypes.TopRail, SubUnitTypes.BottomRail
                If eAnswer Is Nothing Then
                    Dim ProgramCheck As List(Of Guid) = oContext.AddedIDs
                    eAnswer = subunit.ParentWindow.SubUnits.BreadthFirstSearch(eType, ProgramCheck)
                End If

            ' This path applies only to a configuration panel nested inside another configuration
            ' panel.
            Case SubUnitTypes.SnRConfigurationPanel
                If eAnswer Is Nothing And subunit.ParentWindow.SubUnitType = SubUnitTypes.SnRConfigurationPanel Then
                    Dim bOldRails, bOldStiles, bNewRails, bNewStiles As Boolean
                    Dim railInfo As SubunitUpdateLayoutTypeInfo = oContext.InfoPerType(SubUnitTypes.CustomIntermediateRail)
                    Dim stileInfo As SubunitUpdateLayoutTypeInfo = oContext.InfoPerType(SubUnitTypes.CustomIntermediateStile)
                    bOldRails = railInfo.OldSubUnits.Count > 0
                    bNewRails = railInfo.NewNames.Length > 0
                    bOldStiles = stileInfo.OldSubUnits.Count > 0
                    bNewStiles = stileInfo.NewNames.Length > 0
                    'Rails or stiles were present before and still are
                    If bOldRails And bNewRails Or bOldStiles And bNewStiles Then
                        Dim ProgramCheck As List(Of Guid) = oContext.AddedIDs
                        eAnswer = subunit.ParentWindow.SubUnits.FindOneByType(eType, False, ProgramCheck)
                    End If
                    'The rails were all removed
                    If eAnswer Is Nothing AndAlso (bOldRails And Not bNewRails) Then
                        Dim removedConfigWindow As WeltaRia.AWindow = oContext.Removed.FindOneByType(SubUnitTypes.SnRConfigurationPanel, False)
                        If removedConfigWindow IsNot Nothing Then
                            eAnswer = removedConfigWindow.SubUnits.FindOneByName(eType, strName, True)
                        End If
                    End If
                    'The stiles were replaced by rails
                    If eAnswer Is Nothing AndAlso (Not bOldRails And bNewRails And bOldStiles And Not bNewStiles) Then
                        ' The answer source is a deep clone of the parent with the removed windows
                        ' appended as subunits. The parent's answers and the removed subunits'
                        ' answers can then be read from one window.
                        eAnswer = CType(subunit.ParentWindow.Clone(True), WeltaRia.AWindow)
                        eAnswer.SubUnits.AddRange(oContext.Removed)
                        'Skip the intermediate quantity questions so the copied distance answers do not mismatch
                        skip.Add("Number of Intermediate Rails")
                        skip.Add("Custom Number of Intermediate Rails")
                    End If
                    'Rails or stiles were newly added
                    If eAnswer Is Nothing AndAlso (Not bOldRails And bNewRails Or Not bOldStiles And bNewStiles) Then
                        eAnswer = CType(subunit.ParentWindow.Clone(True), WeltaRia.AWindow)
                        eAnswer.SubUnits.AddRange(oContext.Removed)
                        'Skip the intermediate quantity questions so the copied distance answers do not mismatch
                        skip.Add("Number of Intermediate Rails")
                        skip.Add("Custom Number of Intermediate Rails")
                        skip.Add("Number of Intermediate Stiles")
                        skip.Add("Custom Number of Intermediate Stiles")
                    End If
                End If
        End Select

        'Copy the values from the found window, if any
        If eAnswer IsNot Nothing Then
            ' Questions named in skip are not copied. An empty skip list copies every answer.
            SharedLibrary.QnAHelpers.CopyQuestionAnswers(eAnswer, subunit, skip)
            SharedLibrary.QnAHelpers.CopyAppliedImageValues(eAnswer, subunit)
            ' Recording the source lets this subunit's own new children, handled in the recursive
            ' call, copy from the matching children of eAnswer.
            oContext.CopiedFrom.Add(subunit, eAnswer)
        End If
    End Sub
#End Region ' Layout

#Region " PK Serialization "

    ''' <summary>
    ''' Serialize the window/unit specific information.
    ''' </summary>
    ''' <param name="window">The actual backend window to be serialized.</param>
    ''' <param name="XmlWriter">The XmlWriter to write the serialization information in if it can be done directly.</param>
    ''' <param name="ForStandard">True if the serialization is supporting a standard/custom standard section or window,
    ''' false if the serialization is on a configured/custom window in the main dataset.</param>
    ''' <param name="ForHashCode">
    ''' True if the serialization is going to be used exclusively for a hash code function, false
    ''' otherwise.  Added for special case where the serialization is pared down to only the information
    ''' that matters, to avoid hashing information that is significantly changed but irrelevant.
    ''' NOTE: This should _only_ be ignoring items that are GUARANTEED to be irrelevant,
    ''' and not things that vary by time/modes/element IDs/etc.
    ''' </param>
    ''' <remarks>
    ''' NEVER save the ADP as a legacy OBJ file.  Parametric Kernal serialization is the only supported
    ''' ADP file format going forward.
    ''' </remarks>
    Public Overridable Function GetWindowPKSerialization(ByVal window As WeltaRia.AWindow, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' For hash codes nothing is written, so ADP content never changes the hash. The returned
        ' string is always empty.
        If ForHashCode = False Then

            Select Case window.ProductType
                Case ProductTypes.SingleArchStileRail, ProductTypes.DoubleArchStileRail, _
                     ProductTypes.LeftSideArchStileRail, ProductTypes.RightSideArchStileRail, _
                     ProductTypes.QuadArchStileRail
                    StileRailGetWindowPKSerialization(window, XmlWriter, ForStandard, ForHashCode)

                Case Else
                    If SharedLibrary.IsWindowADPSynced(window, SharedLibrary.ADPSyncLevels.Any) Then
                        Dim adpSelected As AAdvacnedDrawingParametric = Nothing
                        If window.ADP IsNot Nothing Then
                            adpSelected = TryCast(window.ADP, AAdvacnedDrawingParametric)
                        End If

                        ' A child ADP is never written at this level.
                        If adpSelected IsNot Nothing AndAlso adpSelected.ParentADP Is Nothing Then
                            'only export a child adp if its parent has been exported. Otherwise we will get garbage from the adp namespaces 
                            Dim XmlSource As String = adpSelected.GetSerialization(ForStandard, ForHashCode)
                            XmlWriter.WriteStartElement("UncompressedADP", Nothing)
                            ' WriteRaw inserts the string unescaped. The loader reads the
                            ' element's InnerXml back as a whole document, so the serialization
                            ' must be a single well-formed root element.
                            XmlWriter.WriteRaw(XmlSource)
                            XmlWriter.WriteEndElement()
                        End If
                    End If
            End Select
        End If
        ' The output goes only through XmlWriter, so the returned string is always empty.
        Return ""
    End Function

    ''' <summary>
    ''' Serializes the Insight window of a Parametric Stile and Rail subunit in the legacy file format into an ADP object in the new PKL file format.
    ''' Some of the current special handling within this process was implemented to discontinue SNR support in the ADP session API
    ''' which was a session persistence feature.  Since the ADP session is built and destroyed the subunit adp session members like
    ''' rail stile and panel are built within the ADP session like the SnRConfigurationPanel, but for the serialization of subunit
    ''' ADPs embedded within a custom configuration WCB file is handled at this level.   Glass adps are also not supported. Non CS
    ''' protocol is given the burden of supporting all these special case implementations.
    ''' </summary>
    ''' <param name="window">The actual backend window to be serialized.</param>
    ''' <param name="XmlWriter">The XmlWriter to write the serialization information in if it can be done directly.</param>
    ''' <param name="ForStandard">True if the serialization is supporting a standard/custom standard section or window,
    ''' false if the serialization is on a configured/custom window in the main dataset.</param>
    ''' <param name="ForHashCode">
    ''' True if the serialization is going to be used exclusively for a hash code function, false
    ''' otherwise.  Added for special case where the serialization is pared down to only the information
    ''' that matters, to avoid hashing information that is significantly changed but irrelevant.
    ''' NOTE: This should _only_ be ignoring items that are GUARANTEED to be irrelevant,
    ''' and not things that vary by time/modes/element IDs/etc.
    ''' </param>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' NEVER save the ADP as a legacy OBJ file.  Parametric Kernal serialization is the only supported
    ''' ADP file format going forward.
    ''' </remarks>
    Protected Function StileRailGetWindowPKSerialization(ByVal window As WeltaRia.AWindow, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' For stile and rail products only the WallAdapters subunit writes an ADP, and only when
        ' it is a StileAndRailDoorSystem. The sync check used for other products is not applied
        ' here. The other subunits get their ADPs from it again at load time.
        If window.SubUnitType = SubUnitTypes.WallAdapters AndAlso Not IsNothing(window.ADP) Then
            Dim ADPObject As StileAndRailDoorSystem = TryCast(window.ADP, StileAndRailDoorSystem)
            If Not IsNothing(ADPObject) Then
                'Saves the adp to the pkl parameter file
                Dim XmlSource As String = ADPObject.GetSerialization(ForStandard, ForHashCode)
                XmlWriter.WriteStartElement("UncompressedADP", Nothing)
                XmlWriter.WriteRaw(XmlSource)
                XmlWriter.WriteEndElement()
            End If
        End If
        'Return empty string as the serialization is done through XmlWriter in this function
        'We do this so existing hashing data comparisons are valid
        Return String.Empty
    End Function

    Public Overridable Function GetWindowsetPKSerialization(ByVal windowset As WeltaRia.AWindowset, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        If ForHashCode = False AndAlso SharedLibrary.IsWindowsetADPSynced(windowset, SharedLibrary.ADPSyncLevels.Any) Then
            Dim adpSelected As AAdvacnedDrawingParametric = Nothing
            If windowset.ADP IsNot Nothing Then
                adpSelected = TryCast(windowset.ADP, AAdvacnedDrawingParametric)
            End If

            If adpSelected IsNot Nothing AndAlso adpSelected.ParentADP Is Nothing Then
                'only export a child adp if its parent has been exported. Otherwise we will get garbage from the adp namespaces 
                Dim XmlSource As String = adpSelected.GetSerialization(ForStandard, ForHashCode)
                XmlWriter.WriteStartElement("UncompressedADP", Nothing)
                XmlWriter.WriteRaw(XmlSource)
                XmlWriter.WriteEndElement()
            End If
        End If
        Return ""
    End Function

    Public Overridable Function GetWindowGroupPKSerialization(ByVal windowgroup As WeltaRia.AWindowGroup, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        If ForHashCode = False AndAlso SharedLibrary.IsWindowGroupADPSynced(windowgroup, SharedLibrary.ADPSyncLevels.Any) Then
            Dim adpSelected As AAdvacnedDrawingParametric = Nothing
            If windowgroup.ADP IsNot Nothing Then
                adpSelected = TryCast(windowgroup.ADP, AAdvacnedDrawingParametric)
            End If

            If adpSelected IsNot Nothing Then

                If adpSelected.ParentADP Is Nothing Then
                    'only export a child adp if its parent has been exported. Otherwise we will get garbage from the adp namespaces 
                    Dim XmlSource As String = adpSelected.GetSerialization(ForStandard, ForHashCode)
                    ' Unlike the other writers, a group writes no element at all when the
                    ' serialization is blank.
                    If Not String.IsNullOrWhiteSpace(XmlSource) Then
                        XmlWriter.WriteStartElement("UncompressedADP", Nothing)
                        XmlWriter.WriteRaw(XmlSource)
                        XmlWriter.WriteEndElement()
                    End If
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Serialize the mull specific information.
    ''' </summary>
    ''' <remarks>
    ''' NEVER save the ADP as a legacy OBJ file.  Parametric Kernal serialization is the only supported
    ''' ADP file format going forward.
    ''' </remarks>
    Public Overridable Function GetMullPKSerialization(ByVal SourceMull As WeltaRia.Mull, ByVal XmlWriter As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        If ForHashCode = False AndAlso SharedLibrary.IsMullADPSynced(SourceMull, SharedLibrary.ADPSyncLevels.Any) Then
            Dim adpSelected As AAdvacnedDrawingParametric = Nothing
            If SourceMull.ADP IsNot Nothing Then
                adpSelected = TryCast(SourceMull.ADP, AAdvacnedDrawingParametric)
            End If

            If adpSelected IsNot Nothing AndAlso adpSelected.ParentADP Is Nothing Then
                'only export a child adp if its parent has been exported. Otherwise we will get garbage from the adp namespaces 
                Dim XmlSource As String = adpSelected.GetSerialization(ForStandard, ForHashCode)
                XmlWriter.WriteStartElement("UncompressedADP", Nothing)
                XmlWriter.WriteRaw(XmlSource)
                XmlWriter.WriteEndElement()
            End If
        End If
        Return ""
    End Function

    Public Overridable Function LoadWindowPKSerialization(ByVal window As WeltaRia.AWindow, ByVal windownode As System.Xml.XmlNode) As String
        Dim adpSerializationNode As System.Xml.XmlNode

        Select Case window.ProductType
            Case ProductTypes.SingleArchStileRail, ProductTypes.DoubleArchStileRail, _
                    ProductTypes.LeftSideArchStileRail, ProductTypes.RightSideArchStileRail, _
                    ProductTypes.QuadArchStileRail
                StileRailLoadWindowPKSerialization(window, windownode)

            Case Else
                'check for an ADP node.
                adpSerializationNode = windownode.SelectSingleNode("UncompressedADP")

                If adpSerializationNode IsNot Nothing Then
                    Dim windowadp As AAdvacnedDrawingParametric = Nothing
                    Dim XmlDoc As New System.Xml.XmlDocument
                    ' With no resolver, external entities and DTDs referenced in the stored XML
                    ' are not fetched while loading.
                    XmlDoc.XmlResolver = Nothing
                    ' The inner XML is the raw string written at save time, reparsed as a
                    ' standalone document.
                    XmlDoc.LoadXml(adpSerializationNode.InnerXml)
                    windowadp = AAdvacnedDrawingParametric.GetADPFromSerialization(XmlDoc.DocumentElement, False)

                    ' The order is: set window.ADP, add base handlers, set AssignedWindow, then
                    ' add sync handlers. The same order is repeated for each child ADP below.
                    If windowadp IsNot Nothing Then
                        'Associate the ADP with the Window and vice versa...
                        window.ADP = windowadp
                        'Add base sync event handlers to the WD ADP
                        AddBaseSyncADPEventHandlers(windowadp)
                        windowadp.AssignedWindow = window
                        'Add sync event handlers to the WD ADP
                        AddSyncADPEventHandlers(windowadp)
                        'WD ADP may have child ADPs which are assigned to sub units
                        Dim AllSubUnitWindows() As WeltaRia.AWindow = SharedLibrary.GetAllWindowObjects(window)
                        'Check all the child adps and find the corresponding subunit window
                        Dim AllChildADPs() As AAdvacnedDrawingParametric = windowadp.GetAllChildADPs
                        ' Each child ADP is matched by BackendID against every window in the tree,
                        ' and the first match wins. A child with no matching window stays
                        ' unassigned.
                        For Each adp As AAdvacnedDrawingParametric In AllChildADPs
                            'prevent searching for ADPs for assigned windows when the child ADP id is nothing. e.g. a branch that isnt selected in the legacy SNR adps
                            If adp.AssignedWindowID <> Guid.Empty Then
                                For Each subunit As WeltaRia.AWindow In AllSubUnitWindows
                                    If adp.AssignedWindowID = subunit.BackendID Then
                                        'Associate the adp with the subunit and vice versa
                                        subunit.ADP = adp
                                        AddBaseSyncADPEventHandlers(adp)
                                        adp.AssignedWindow = subunit
                                        AddSyncADPEventHandlers(adp)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Extracts a Parametric Stile and Rail window and serialization of the insight object from the
    ''' legacy file format into an ADP object in the new PKL file format.
    ''' Some of the current special handling within this process was implemented to discontinue SNR support in the ADP session API.
    ''' Since the ADP session is built and destroyed, the subunits like rail stile and panel are managed within the ADP session.
    ''' This SNR specific serialization is handled at this level in the custom configuration WCB file. Glass adps are also not
    ''' supported in the tube special case. Window sync event handlers are required to be added in all special cases here.
    ''' </summary>
    ''' <param name="window">The Stile rail window that has the adp object used as the legacy file format for rail stile etc</param>
    ''' <param name="windownode">The corresponding xml node to get the serialization string as xml node for the adp object</param>
    Protected Function StileRailLoadWindowPKSerialization(ByVal window As WeltaRia.AWindow, ByVal windownode As System.Xml.XmlNode) As String
        Dim webadpnode As System.Xml.XmlNode
        Select Case window.SubUnitType
            Case SubUnitTypes.WallAdapters
                'check for an ADP node.
                webadpnode = windownode.SelectSingleNode("UncompressedADP")

                If Not IsNothing(webadpnode) Then
                    ' The stile and rail format expects an ADP element inside UncompressedADP and
                    ' parses that node in place, without reparsing the inner XML.
                    Dim adpwebnode As System.Xml.XmlNode = webadpnode.SelectSingleNode("ADP")
                    Dim windowadp As AAdvacnedDrawingParametric = Nothing
                    If adpwebnode IsNot Nothing Then
                        windowadp = AAdvacnedDrawingParametric.GetADPFromSerialization(adpwebnode, False)
                        window.ADP = windowadp
                        'Add sync event handlers to the WD ADP
                        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "AddADPEventHandler", New Object() {windowadp})

                        'If none present then just return
                        If window.SubUnits.Count <> 0 Then
                            'Associate the ADP with the Window and vice versa...
                            LoadSerializationAssignStileRailADPs(windowadp, SharedLibrary.GetAllWindowObjects(window))
                        End If
                    End If
                End If
            Case Else
                ' Other stile and rail windows take their ADP from the windowset's WallAdapters
                ' subunit. That subunit's ADP must already be loaded, otherwise nothing is
                ' assigned here.
                If window.ParentWindowset IsNot Nothing Then
                    Dim stilerailwindow As WeltaRia.AWindow = window.ParentWindowset.SubUnits.FindOneByType(SubUnitTypes.WallAdapters, False)
                    If stilerailwindow IsNot Nothing AndAlso stilerailwindow.ADP IsNot Nothing Then
                        Dim railadp As AAdvacnedDrawingParametric = TryCast(stilerailwindow.ADP, AAdvacnedDrawingParametric)
                        LoadSerializationAssignStileRailADPs(railadp, New WeltaRia.AWindow() {window})
                    End If
                End If
        End Select

        Return ""
    End Function

#End Region 'PK Serialization


End Class
