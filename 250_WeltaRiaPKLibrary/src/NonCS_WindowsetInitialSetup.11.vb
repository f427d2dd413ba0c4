' Reads mull data from XML child nodes, matches those mulls to the edges of each window in a
' windowset, and sets up the ADP objects (AAdvacnedDrawingParametric) for window groups,
' windowsets, windows and mulls. FindMatchingMulls calls GetMullData once for each existing
' windowset mull. GetMullData clones that mull for every XML node and fills the clone from the
' node's attributes through GetAttrValue. The accepted clones then replace windowset.mulls and are
' cross-linked with the windows beside them. The Initialize*Adp and Setup*ADP methods share one
' order: choose or construct an ADP, attach base sync handlers, assign the model object, attach
' sync handlers, sync from it, then create child ADPs. The overridable Get*InitialADP, Construct*
' and Is*UEFCompatable methods let a subclass change which ADP type or compatibility answer
' applies.
Imports System.Xml

Partial Public Class NonCS_WindowsetInitialSetup
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Nothing happens unless both the windowset and the node list are non-null. Every window side
    ''' that already has a mull is checked against the clones built for that mull. An accepted clone
    ''' is shared by MullID, replaces the window's side mull, and gets the window added to its
    ''' opposite-side list. At the end windowset.mulls is replaced by only the accepted clones, so a
    ''' windowset mull with no matching clone on any window edge is dropped.
    ''' </summary>
    Private Sub FindMatchingMulls(ByVal windowset As AWindowset, ByVal alMullNodes As XmlNode)

        Dim alMulls As New WeltaRia.MullList
        Dim alClickMulls As WeltaRia.MullList

        ' 0.03125 equals 1/32. The length test accepts a difference equal to it (<=), while the
        ' position tests need a difference strictly below it (<).
        Dim dblMatchTolerance As Single = 0.03125

        ' Collects the accepted clones, at most one per MullID, so windows that meet the same mull
        ' end up sharing a single instance. This list becomes windowset.mulls.
        alClickMulls = New MullList
        Dim dblStartX As Single = 0
        Dim dblStartY As Single = 0

        If windowset IsNot Nothing Then
            If alMullNodes IsNot Nothing Then
                Dim alNewClickableMulls As New Dictionary(Of Mull, MullList)

                ' Setup a list of clickable mulls, one for each windowset mull to preven getting multiple mulls that click on the same thing
                For Each oWindowsetMull As Mull In windowset.mulls
                    ' Each windowset mull gets its own full candidate list from the same XML
                    ' nodes, so the same MullID can appear once in every list.
                    alMulls = GetMullData(windowset, alMullNodes, oWindowsetMull)
                    ' Dictionary.Add throws if windowset.mulls holds the same mull object twice.
                    alNewClickableMulls.Add(oWindowsetMull, alMulls)
                Next
                ' Try to assign click mulls to window browsers
                For Each wdwUnit As AWindow In windowset.Windows
                    ' The lookup below uses the window's current RightMull as the key. A window
                    ' whose side mull has already been swapped for a clone would no longer find it
                    ' in the dictionary.
                    If wdwUnit.RightMull IsNot Nothing Then
                        ' See if there are any mulls that "click in" on the right side
                        If alNewClickableMulls.ContainsKey(wdwUnit.RightMull) Then
                            ' Check for any mulls that are right on the right side of the window
                            alMulls = alNewClickableMulls.Item(wdwUnit.RightMull)
                            ' The right edge is tested at the point (EndX, StartY) of the window.
                            dblStartX = wdwUnit.EndX
                            dblStartY = wdwUnit.StartY
                            ' A candidate is accepted when three things hold. First, its X extent
                            ' is within tolerance of Value. Second, the edge X is near the mull's
                            ' StartX or lies inside [StartX, EndX]. Third, the edge Y is near
                            ' StartY or lies inside [StartY, EndY]. AndAlso binds tighter than
                            ' OrElse, so each test reads "near OrElse (inside)". For example, with
                            ' StartX 10, EndX 10.5, Value 0.5 and window EndX 10.02, the length
                            ' difference is 0 and the X gap is 0.02, so both pass.
                            For Each mullCheck As Mull In alMulls
                                ' Now see if the Length of the mull matches the size of a
                                If Math.Abs(Math.Abs(mullCheck.EndX - mullCheck.StartX) - mullCheck.Value) <= dblMatchTolerance Then
                                    ' See if the start of the mull is within the tolerance specified
                                    If Math.Abs(mullCheck.StartX - dblStartX) < dblMatchTolerance OrElse dblStartX <= mullCheck.EndX AndAlso dblStartX >= mullCheck.StartX Then
                                        ' See if the y value of the windows start point is close to the end point of the mull
                                        If Math.Abs(mullCheck.StartY - dblStartY) < dblMatchTolerance OrElse dblStartY <= mullCheck.EndY AndAlso dblStartY >= mullCheck.StartY Then
                                            ' The code treats Nothing from Item as "MullID not yet
                                            ' collected", so only the first clone with that ID is
                                            ' added. A later clone with the same ID resolves to
                                            ' the one already stored.
                                            If alClickMulls.Item(mullCheck.MullID) Is Nothing Then alClickMulls.Add(mullCheck)
                                            ' When several candidates pass, the side mull is
                                            ' reassigned each time and the last accepted one wins.
                                            ' Each accepted mull still receives the window in its
                                            ' list.
                                            wdwUnit.RightMull = alClickMulls(mullCheck.MullID)
                                            If Not wdwUnit.RightMull.LeftWindows.Contains(wdwUnit) Then
                                                ' The Contains check keeps the window from being
                                                ' listed twice on one mull.
                                                wdwUnit.RightMull.LeftWindows.Add(wdwUnit)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    End If
                    ' Mirrors the right-side block, but the window sits in the accepted mull's
                    ' RightWindows list.
                    If wdwUnit.LeftMull IsNot Nothing Then
                        ' See if there are any mulls that "click in" on the left side
                        If alNewClickableMulls.ContainsKey(wdwUnit.LeftMull) Then
                            ' Check for any mulls that are right on the left side of the window
                            alMulls = alNewClickableMulls.Item(wdwUnit.LeftMull)
                            ' The left edge is tested at (StartX, StartY).
                            dblStartX = wdwUnit.StartX
                            dblStartY = wdwUnit.StartY
                            For Each mullCheck As Mull In alMulls
                                ' Now see if the Length of the mull matches the size of a
                                If Math.Abs(Math.Abs(mullCheck.EndX - mullCheck.StartX) - mullCheck.Value) <= dblMatchTolerance Then
                                    ' See if the start of the mull is within the tolerance specified
                                    If Math.Abs(mullCheck.StartX - dblStartX) < dblMatchTolerance OrElse dblStartX <= mullCheck.EndX AndAlso dblStartX >= mullCheck.StartX Then
                                        ' See if the y value of the windows start point is close to the end point of the mull
                                        If Math.Abs(mullCheck.StartY - dblStartY) < dblMatchTolerance OrElse dblStartY <= mullCheck.EndY AndAlso dblStartY >= mullCheck.StartY Then
                                            If alClickMulls.Item(mullCheck.MullID) Is Nothing Then alClickMulls.Add(mullCheck)
                                            wdwUnit.LeftMull = alClickMulls(mullCheck.MullID)
                                            If Not wdwUnit.LeftMull.RightWindows.Contains(wdwUnit) Then
                                                wdwUnit.LeftMull.RightWindows.Add(wdwUnit)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Top and bottom blocks compare the mull's Y extent, not its X extent, against
                    ' Value.
                    If wdwUnit.TopMull IsNot Nothing Then
                        ' See if there are any mulls that "click in" on the top of the window
                        If alNewClickableMulls.ContainsKey(wdwUnit.TopMull) Then
                            ' Check for any mulls that are right on the top of the window
                            alMulls = alNewClickableMulls.Item(wdwUnit.TopMull)
                            ' The top edge is tested at (StartX, EndY).
                            dblStartX = wdwUnit.StartX
                            dblStartY = wdwUnit.EndY
                            For Each mullCheck As Mull In alMulls
                                ' Now see if the Length of the mull matches the size of a
                                If Math.Abs(Math.Abs(mullCheck.EndY - mullCheck.StartY) - mullCheck.Value) <= dblMatchTolerance Then
                                    ' See if the start of the mull is within the tolerance specified
                                    If Math.Abs(mullCheck.StartX - dblStartX) < dblMatchTolerance OrElse dblStartX <= mullCheck.EndX AndAlso dblStartX >= mullCheck.StartX Then
                                        ' See if the y value of the windows start point is close to the end point of the mull
                                        If Math.Abs(mullCheck.StartY - dblStartY) < dblMatchTolerance OrElse dblStartY <= mullCheck.EndY AndAlso dblStartY >= mullCheck.StartY Then
                                            ' Uses the same ID-based sharing as the side blocks.
                                            ' The window is recorded in BottomWindows of the
                                            ' accepted mull.
                                            If alClickMulls.Item(mullCheck.MullID) Is Nothing Then alClickMulls.Add(mullCheck)
                                            wdwUnit.TopMull = alClickMulls(mullCheck.MullID)
                                            If Not wdwUnit.TopMull.BottomWindows.Contains(wdwUnit) Then
                                                wdwUnit.TopMull.BottomWindows.Add(wdwUnit)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' The bottom edge uses (StartX, StartY), the same point as the left edge. The
                    ' window is recorded in TopWindows of the accepted mull.
                    If wdwUnit.BottomMull IsNot Nothing Then
                        ' See if there are any mulls that "click in" on the bottom of the window
                        If alNewClickableMulls.ContainsKey(wdwUnit.BottomMull) Then
                            ' Check for any mulls that are right on the bottom of the window
                            alMulls = alNewClickableMulls.Item(wdwUnit.BottomMull)
                            dblStartX = wdwUnit.StartX
                            dblStartY = wdwUnit.StartY
                            For Each mullCheck As Mull In alMulls
                                ' Now see if the Length of the mull matches the size of a
                                If Math.Abs(Math.Abs(mullCheck.EndY - mullCheck.StartY) - mullCheck.Value) <= dblMatchTolerance Then
                                    ' See if the start of the mull is within the tolerance specified
                                    If Math.Abs(mullCheck.StartX - dblStartX) < dblMatchTolerance OrElse dblStartX <= mullCheck.EndX AndAlso dblStartX >= mullCheck.StartX Then
                                        ' See if the y value of the windows start point is close to the end point of the mull
                                        If Math.Abs(mullCheck.StartY - dblStartY) < dblMatchTolerance OrElse dblStartY <= mullCheck.EndY AndAlso dblStartY >= mullCheck.StartY Then
                                            If alClickMulls.Item(mullCheck.MullID) Is Nothing Then alClickMulls.Add(mullCheck)
                                            wdwUnit.BottomMull = alClickMulls(mullCheck.MullID)
                                            If Not wdwUnit.BottomMull.TopWindows.Contains(wdwUnit) Then
                                                wdwUnit.BottomMull.TopWindows.Add(wdwUnit)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                ' Update the mulls
                windowset.mulls = alClickMulls
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns one clone of oExistingMull for each child of alMullNodes, in document order. Every
    ''' field the XML supplies overrides the cloned value, and any optional node that is absent
    ''' leaves the cloned value in place. An empty node list gives an empty list.
    ''' </summary>
    Private Function GetMullData(ByVal windowset As AWindowset, ByVal alMullNodes As XmlNode, ByVal oExistingMull As Mull) As MullList
        ' Only the floating-point fields are parsed with the invariant culture, so "0.5" reads the
        ' same on any locale. The Int32 and Boolean conversions use the current culture.
        Dim iFormatProvider As System.IFormatProvider = System.Globalization.CultureInfo.InvariantCulture

        Dim alMulls As New MullList
        Dim oAttr As XmlNode

        For Each oMulls As XmlNode In alMullNodes.ChildNodes

            Dim alAnswer As WeltaRia.Answer
            Dim strMullName As String
            Dim oMull As Mull
            Dim gdAnsweredByID As Guid
            Dim gdMullID As Guid
            Dim bFound As Boolean = False

            ' Cloning first carries over Answers, MullOptions and any current selections from the
            ' existing mull. The answer and option lookups below search those copied collections.
            oMull = oExistingMull.Clone()

            strMullName = ""

            ' mullid, mulltype, value, width and height are read without a null check. If any of
            ' them is missing, GetAttrValue is called on Nothing and the load fails with an
            ' exception.
            oAttr = oMulls.SelectSingleNode("mullid")
            gdMullID = New Guid(GetAttrValue(oAttr, 0))
            oMull.MullID = gdMullID

            oAttr = oMulls.SelectSingleNode("answeredby")
            If oAttr IsNot Nothing Then
                oMull.AnsweredBy = Convert.ToInt32(GetAttrValue(oAttr, 0))
            End If
            oAttr = oMulls.SelectSingleNode("visualindicator")
            If oAttr IsNot Nothing Then
                oMull.VisualIndicator = GetAttrValue(oAttr, 0)
            End If
            oAttr = oMulls.SelectSingleNode("mulltype")
            oMull.MullType = Convert.ToInt32(GetAttrValue(oAttr, 0))

            ' A missing currentanswerid node and an explicit empty Guid both count as "no answer"
            ' and clear CurrentAnswer.
            oAttr = oMulls.SelectSingleNode("currentanswerid")
            If oAttr IsNot Nothing Then
                gdAnsweredByID = New Guid(GetAttrValue(oAttr, 0))
            Else
                gdAnsweredByID = Guid.Empty
            End If
            If gdAnsweredByID <> Guid.Empty Then
                oAttr = oMulls.SelectSingleNode("answername")
                If oAttr IsNot Nothing Then strMullName = GetAttrValue(oAttr, 0) Else strMullName = "Unknown"
                ' If no answer in the cloned Answers list has the given ID, CurrentAnswer keeps
                ' whatever the clone carried from the existing mull.
                For Each alAnswer In oMull.Answers
                    If alAnswer.ID = gdAnsweredByID Then
                        oMull.CurrentAnswer = alAnswer
                        bFound = True
                        Exit For
                    End If
                Next
            Else
                oMull.CurrentAnswer = Nothing
            End If
            oAttr = oMulls.SelectSingleNode("locked")
            If oAttr IsNot Nothing Then
                oMull.Locked = Convert.ToBoolean(GetAttrValue(oAttr, 0))
            End If
            oAttr = oMulls.SelectSingleNode("value")
            ' Value is the length that FindMatchingMulls compares against the mull's extent when
            ' matching it to a window edge.
            oMull.Value = Convert.ToDouble(GetAttrValue(oAttr, 0), iFormatProvider)
            oAttr = oMulls.SelectSingleNode("startx")
            If oAttr IsNot Nothing Then
                oMull.StartX = Convert.ToDouble(GetAttrValue(oAttr, 0), iFormatProvider)
            End If
            oAttr = oMulls.SelectSingleNode("starty")
            If oAttr IsNot Nothing Then
                oMull.StartY = Convert.ToDouble(GetAttrValue(oAttr, 0), iFormatProvider)
            End If
            oAttr = oMulls.SelectSingleNode("visualindicator")
            If oAttr IsNot Nothing Then
                oMull.VisualIndicator = GetAttrValue(oAttr, 0)
            End If
            oAttr = oMulls.SelectSingleNode("width")
            ' Width and height are required. StartX and StartY are optional and fall back to the
            ' cloned coordinates.
            oMull.Width = Convert.ToDouble(GetAttrValue(oAttr, 0), iFormatProvider)
            oAttr = oMulls.SelectSingleNode("height")
            oMull.Height = Convert.ToDouble(GetAttrValue(oAttr, 0), iFormatProvider)
            oAttr = oMulls.SelectSingleNode("CompareValueTolerance")
            If oAttr IsNot Nothing Then
                oMull.CompareValueTolerance = Convert.ToDouble(GetAttrValue(oAttr, 0), iFormatProvider)
            End If

            ' Built after all coordinates are read, so PreviousBox reflects the parsed start and
            ' size, or the cloned ones where the XML omitted them.
            oMull.PreviousBox = New DorroTo.RenderControl.ZALDETIARectangleF(oMull.StartX, oMull.StartY, oMull.Width, oMull.Height)

            ' The custom-answer, custom-value, question and option nodes are read only when the
            ' library's app config enables the extended structure. Otherwise they are ignored even
            ' if present.
            If windowset.LibraryObject.ParadigmPlusAppConfigTyped.UseExtendedMullDatabaseStructure Then
                oAttr = oMulls.SelectSingleNode("MullCustomAnswer")
                If oAttr IsNot Nothing Then
                    oMull.MullCustomAnswer = Convert.ToInt32(GetAttrValue(oAttr, 0))
                End If

                oAttr = oMulls.SelectSingleNode("customvalue")
                If oAttr IsNot Nothing Then
                    oMull.IsCustom = Boolean.Parse(GetAttrValue(oAttr, 0))
                End If

                oAttr = oMulls.SelectSingleNode("xmullquestions")
                If oAttr IsNot Nothing Then
                    oMull.LoadQuestionSerialization(oAttr)
                End If

                ' For an Integer, Nothing means 0, so this branch runs for any nonzero MullType. A
                ' zero MullType clears the answer and the option and marks the mull custom.
                If oMull.MullType <> Nothing Then
                    oAttr = oMulls.SelectSingleNode("selectedmulloption")
                    If oAttr IsNot Nothing Then
                        Dim selectedMullOption As Integer
                        Dim selectedMullName As String = String.Empty
                        ' The first attribute holds the option ID to match, and the second is read
                        ' as the name.
                        selectedMullOption = Convert.ToInt32(GetAttrValue(oAttr, 0))
                        selectedMullName = GetAttrValue(oAttr, 1)
                        bFound = False
                        ' The match is made against MullOption.MullID. A hit marks the selection
                        ' as answered by the user.
                        For Each oMullOption As MullOption In oMull.MullOptions
                            If oMullOption.MullID = selectedMullOption Then
                                oMull.SelectedMullOption = oMullOption
                                oMull.MullOptionAnsweredBy = AnsweredBy.User
                                bFound = True
                                Exit For
                            End If
                        Next
                        ' If it's still not found, assign it to the first option
                        If oMull.SelectedMullOption Is Nothing AndAlso oMull.MullOptions.Count > 0 Then
                            ' Falls back to the first option only when nothing is selected at all.
                            ' If the clone already carried a selection, an unmatched ID leaves
                            ' that selection in place.
                            oMull.SelectedMullOption = oMull.MullOptions(0)
                            oMull.MullOptionAnsweredBy = AnsweredBy.User
                        End If
                    End If
                Else
                    oMull.CurrentAnswer = Nothing
                    oMull.IsCustom = True
                    oMull.SelectedMullOption = Nothing
                End If
            End If

            ' Each node yields exactly one mull, even when optional data was missing.
            alMulls.Add(oMull)

        Next

        Return alMulls
    End Function

    ''' <summary>
    ''' Returns the value of the attribute at index Count on the given element. The XML keeps each
    ''' field's value in attributes, mostly at index 0. A null node or an index past the attribute
    ''' count raises an exception.
    ''' </summary>
    Private Function GetAttrValue(ByVal node As XmlNode, ByVal Count As Integer) As String
        Dim map As XmlNamedNodeMap
        Dim text As String
        map = node.Attributes
        text = map.Item(Count).Value

        Return text
    End Function

    ''' <summary>
    ''' Both lookups pass the same key, CStr(Nothing). When both return a question and the second is
    ''' visible, the first question's Visible is set to true only if the second has a current answer
    ''' whose backend name is "Yes". In any other case Visible is left unchanged.
    ''' </summary>
    Private Sub EdsAdpTransomFiltering(ByVal windowset As AWindowset)
        Dim xLayoutQ As Question
        Dim logicQ As Question

        xLayoutQ = windowset.LayoutQuestions(CStr(Nothing))
        If xLayoutQ IsNot Nothing Then
            logicQ = windowset.LayoutQuestions(CStr(Nothing))
            If logicQ IsNot Nothing Then
                If logicQ.Visible Then
                    xLayoutQ.Visible = logicQ.CurrentAnswer IsNot Nothing AndAlso logicQ.CurrentAnswerBackendName = "Yes"
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Unlike the windowset and window versions, this assigns windowGroup.ADP even when no ADP is
    ''' chosen, clearing any earlier one. It also recalculates before creating child ADPs.
    ''' </summary>
    Private Function InitializeWindowGroupAdp(ByVal windowGroup As AWindowGroup) As AAdvacnedDrawingParametric
        Dim InitialADP As AAdvacnedDrawingParametric
        InitialADP = GetWindowGroupInitialADP(windowGroup)
        windowGroup.ADP = InitialADP
        If InitialADP IsNot Nothing Then
            AddBaseSyncADPEventHandlers(InitialADP)
            InitialADP.AssignedWindowGroup = windowGroup
            AddSyncADPEventHandlers(InitialADP)
            ' Pulls state from the assigned group only after both handler sets are attached and
            ' AssignedWindowGroup is set. Recalculate and CreateChildADPs then work from the
            ' synced values.
            InitialADP.SyncFromAssigned()
            InitialADP.Recalculate()
            InitialADP.CreateChildADPs()
        End If
        Return InitialADP
    End Function

    ''' <summary>
    ''' When no ADP applies, the windowset keeps its existing ADP. This path syncs and creates
    ''' children but does not call Recalculate.
    ''' </summary>
    Private Function InitializeWindowsetAdp(ByVal windowset As AWindowset) As AAdvacnedDrawingParametric
        Dim InitialADP As AAdvacnedDrawingParametric
        InitialADP = GetWindowsetInitialADP(windowset)
        If InitialADP IsNot Nothing Then
            windowset.ADP = InitialADP
            AddBaseSyncADPEventHandlers(InitialADP)
            InitialADP.AssignedWindowset = windowset
            AddSyncADPEventHandlers(InitialADP)
            InitialADP.SyncFromAssigned()
            InitialADP.CreateChildADPs()
        End If
        Return InitialADP
    End Function

    ''' <summary>
    ''' When no ADP applies, the window keeps its existing ADP.
    ''' </summary>
    Private Function InitializeWindowAdp(ByVal unit As AWindow) As AAdvacnedDrawingParametric
        Dim InitialADP As AAdvacnedDrawingParametric
        InitialADP = GetWindowInitialADP(unit)
        If InitialADP IsNot Nothing Then
            unit.ADP = InitialADP
            AddBaseSyncADPEventHandlers(InitialADP)
            InitialADP.AssignedWindow = unit
            AddSyncADPEventHandlers(InitialADP)
            ' In the sunroom configurator the window ADP is wired but not synced from the window
            ' before its children are created.
            If Not LibraryObject.InSunRoomConfigurator Then
                InitialADP.SyncFromAssigned()
            End If
            InitialADP.CreateChildADPs()
        End If
        Return InitialADP
    End Function

    ''' <summary>
    ''' The checks run in priority order. The sunroom configurator always gets a SunroomOverallGrid.
    ''' A group with no windowsets gets no ADP. Otherwise only the first windowset decides whether
    ''' the EDS group ADP is used.
    ''' </summary>
    Public Overridable Function GetWindowGroupInitialADP(ByVal SourceWindowGroup As AWindowGroup) As AAdvacnedDrawingParametric
        Dim Adp As AAdvacnedDrawingParametric = Nothing

        If LibraryObject.InSunRoomConfigurator Then
            Return New SunroomOverallGrid
        End If

        If SourceWindowGroup.WindowSets.Count = 0 Then
            Return Adp
        End If

        If UseEdsAdp(SourceWindowGroup.WindowSets(0)) Then
            Return New EdsWindowGroupAdp
        End If

        Return Adp

    End Function

    ''' <summary>
    ''' Garage windowsets get a grid manager with syncing on and automatic shape calculation off.
    ''' Because the EDS check runs afterwards, a garage windowset that also qualifies for EDS gets
    ''' EdsSystemAdp instead.
    ''' </summary>
    Public Overridable Function GetWindowsetInitialADP(ByVal SourceWindowset As AWindowset) As AAdvacnedDrawingParametric

        Dim Adp As AAdvacnedDrawingParametric = Nothing


        If LibraryObject.InSunRoomConfigurator Then
            Return New SunroomWindowSetGridManager
        End If

        If SourceWindowset.ProductType = ProductTypes.Garage Then
            Dim test As New WindowsetGridManager
            test.SyncingEnabled = True
            test.AutoCalculateShape = False
            Adp = test
        End If

        If UseEdsAdp(SourceWindowset) Then
            Adp = New EdsSystemAdp
        End If

        Return Adp

    End Function

    ''' <summary>
    ''' Returns Nothing when no rule applies. The sunroom rule comes first, then garage, then the
    ''' door and transom template tests.
    ''' </summary>
    Public Overridable Function GetWindowInitialADP(ByVal SourceWindow As AWindow) As AAdvacnedDrawingParametric

        Dim Adp As AAdvacnedDrawingParametric = Nothing

        If LibraryObject.InSunRoomConfigurator Then
            Return New SunroomWindow
        End If

        If SourceWindow.ProductType = ProductTypes.Garage Then
            ' As a side effect, garage windows are marked to show their sub-unit separately before
            ' the garage door ADP is returned.
            SourceWindow.SubUnitShownSeparate = True
            Dim oADP As New GarageDoorParametric
            oADP.SyncingEnabled = True
            oADP.DrawingSettings.LayerName = "Garage Door"
            Return oADP
        End If

        ' Door templates take precedence over transom templates. A door-template window with
        ' SubUnitType NotSpecified gets no ADP and is never tried as a transom.
        If UseEdsAdpAsDoor(SourceWindow.CurrentTemplates) Then
            Select Case SourceWindow.SubUnitType
                Case SubUnitTypes.NotSpecified
                    Adp = Nothing
                Case Else
                    Adp = New EdsDoorAdp
            End Select
        ElseIf UseEdsAdpAsTransom(SourceWindow.CurrentTemplates) Then
            Adp = New EdsTransomAdp
        End If

        Return Adp
    End Function

    ''' <summary>
    ''' The base implementation returns Nothing, so no mull ADP is supplied unless a subclass
    ''' overrides it.
    ''' </summary>
    Public Overridable Function GetWindowsetMullInitialADP(ByVal SourceWindowset As AWindowset, ByVal SourceMull As Mull) As AAdvacnedDrawingParametric

        Return Nothing

    End Function

    Public Overridable Function GetWindowGroupMullInitialADP(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceMull As Mull) As AAdvacnedDrawingParametric

        Return Nothing

    End Function

    ''' <summary>
    ''' A group is compatible only if every windowset is. The loop stops at the first failure, and a
    ''' group with no windowsets counts as compatible.
    ''' </summary>
    Protected Overridable Function IsWindowGroupUEFCompatable(ByVal SourceWindowGroup As AWindowGroup) As Boolean

        Dim Result As Boolean = True
        For Each Windowset As AWindowset In SourceWindowGroup.WindowSets
            If Not IsWindowsetUEFCompatable(Windowset) Then
                Result = False
                Exit For
            End If
        Next
        Return Result

    End Function

    Protected Overridable Function IsWindowsetUEFCompatable(ByVal SourceWindowset As AWindowset) As Boolean

        Dim Result As Boolean = True

        ' The Add_On, Picture and Tracker configurations fail at once, and their windows are not
        ' examined.
        Select Case SourceWindowset.ProductConfiguration
            Case ProductConfigurations.Add_On
                Result = False
            Case ProductConfigurations.Picture
                Result = False
            Case ProductConfigurations.Tracker
                Result = False
        End Select

        If Result Then
            For Each Window As AWindow In SourceWindowset.Windows
                If Not IsWindowUEFCompatable(Window) Then
                    Result = False
                    Exit For
                End If
            Next

        End If

        Return Result

    End Function

    ''' <summary>
    ''' A window must pass three filters in turn: its configuration, its product type and its shape.
    ''' For example, a Square DoubleHung window fails on product type, and a casement-like type that
    ''' is not listed still fails unless its Shape is Square.
    ''' </summary>
    Protected Overridable Function IsWindowUEFCompatable(ByVal SourceWindow As AWindow) As Boolean

        Dim Result As Boolean = True

        Select Case SourceWindow.ProductConfiguration
            Case ProductConfigurations.Add_On
                Result = False
            Case ProductConfigurations.Picture
                Result = False
            Case ProductConfigurations.Tracker
                Result = False
        End Select

        If Result Then
            Select Case SourceWindow.ProductType
                Case ProductTypes.SingleHung
                    Result = False
                Case ProductTypes.DoubleHung
                    Result = False
                Case ProductTypes.ZeroClearanceDoubleHung
                    Result = False
                Case ProductTypes.DoubleGlidingWindow
                    Result = False
                Case ProductTypes.PictureWindow
                    Result = False
            End Select
        End If

        If Result Then
            ' Square is the only shape that keeps the result true.
            Select Case SourceWindow.Shape
                Case WindowTypes.Square
                Case Else
                    Result = False
            End Select
        End If


        Return Result

    End Function

    ''' <summary>
    ''' The mull-level checks always report compatible in this base class.
    ''' </summary>
    Protected Overridable Function IsWindowsetMullUEFCompatable(ByVal SourceWindowset As AWindowset, ByVal SourceMull As Mull) As Boolean
        Return True
    End Function

    Protected Overridable Function IsWindowGroupMullUEFCompatable(ByVal SourceWindowGroup As AWindowset, ByVal SourceMull As Mull) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Expects ConstructMullADP to return an object. The ADP is assigned to mull.ADP before the
    ''' base handlers are attached, and AssignedMull is set before the sync handlers and
    ''' SyncFromAssigned run.
    ''' </summary>
    Public Sub SetupMullADP(ByVal mull As Mull, ByVal windowgroup As AWindowGroup)

        Dim mullADP As AMullADP = Nothing

        mullADP = ConstructMullADP(mull, windowgroup)

        mullADP.SyncingEnabled = True
        mullADP.Shape = ExtendedShapes.Rectangle

        mull.ADP = mullADP
        AddBaseSyncADPEventHandlers(mullADP)
        mullADP.AssignedMull = mull

        mullADP.MullOrientation = mull.MullOrientation

        mullADP.FillStyle = DorroTo.RenderControl.Primes.PrimeFill.Solid
        ' A vertical mull gets its width fixed as a percentage, and a horizontal one its height.
        ' Any other orientation leaves both sizing methods unchanged.
        Select Case mull.MullOrientation
            Case MullOrientations.Vertical
                mullADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)
            Case MullOrientations.Horizontal
                mullADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)
        End Select
        AddSyncADPEventHandlers(mullADP)
        mullADP.SyncFromAssigned()
        mullADP.Recalculate()

        mullADP.CreateChildADPs()

    End Sub

    ''' <summary>
    ''' Follows the same order as SetupMullADP, with two additions. The segments are added before
    ''' syncing and recalculation. Each segment's event handlers are attached here, after
    ''' Recalculate, because SetupMullSegmentADP leaves segments unwired.
    ''' </summary>
    Public Sub SetupSegmentedMullADP(ByVal mull As Mull, ByVal windowgroup As AWindowGroup, ByVal segments As List(Of AMullSegmentADP))

        Dim mullADP As ASegmentedMullADP = Nothing

        mullADP = ConstructSegmentedMullADP(mull, windowgroup)

        mullADP.SyncingEnabled = True
        mullADP.Shape = ExtendedShapes.Rectangle

        mull.ADP = mullADP
        AddBaseSyncADPEventHandlers(mullADP)
        mullADP.AssignedMull = mull

        mullADP.MullOrientation = mull.MullOrientation

        mullADP.FillStyle = DorroTo.RenderControl.Primes.PrimeFill.Solid
        Select Case mull.MullOrientation
            Case MullOrientations.Vertical
                mullADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)
            Case MullOrientations.Horizontal
                mullADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)
        End Select

        ' The segments must be added before SyncFromAssigned and Recalculate so that those calls
        ' see them.
        mullADP.AddSegments(segments)
        AddSyncADPEventHandlers(mullADP)
        mullADP.SyncFromAssigned()
        mullADP.Recalculate()

        For Each segment As AMullSegmentADP In segments
            AddBaseSyncADPEventHandlers(segment)
            AddSyncADPEventHandlers(segment)
        Next

        mullADP.CreateChildADPs()


    End Sub

    ''' <summary>
    ''' Builds one unwired segment with syncing off. Single.MinValue for startPoint or endPoint
    ''' means "use the mull's own start or end along its length". For example, a vertical mull with
    ''' StartY 0 and EndY 48, given startPoint MinValue and endPoint 24, gets StartY 0 and Height
    ''' 24.
    ''' </summary>
    Public Function SetupMullSegmentADP(ByVal mull As Mull, ByVal windowgroup As AWindowGroup, ByVal startPoint As Single, ByVal endPoint As Single, ByVal boundingADP As AAdvacnedDrawingParametric) As AMullSegmentADP

        Dim segmentADP As AMullSegmentADP = Nothing

        segmentADP = ConstructMullSegmentADP(mull, windowgroup, boundingADP)

        segmentADP.AssignedMull = mull
        segmentADP.MullOrientation = mull.MullOrientation

        segmentADP.BoundingADP = boundingADP

        segmentADP.SyncingEnabled = False
        segmentADP.Shape = ExtendedShapes.Rectangle

        ' Child ADPs are created before the segment's geometry is set below.
        segmentADP.CreateChildADPs()

        ' A vertical segment copies the mull's X and width and takes its Y span from the points. A
        ' horizontal one does the reverse.
        If mull.MullOrientation = MullOrientations.Vertical Then
            segmentADP.Width = mull.Width
            segmentADP.StartX = mull.StartX
            If startPoint = Single.MinValue Then
                startPoint = mull.StartY
            End If

            If endPoint = Single.MinValue Then
                endPoint = mull.EndY
            End If

            segmentADP.StartY = startPoint
            segmentADP.Height = endPoint - startPoint
            segmentADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)
            ' The length along the mull is fixed as a percentage only when no bounding ADP is
            ' given. The cross dimension is always fixed.
            If boundingADP Is Nothing Then
                segmentADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)
            End If
        Else
            segmentADP.Height = mull.Height
            segmentADP.StartY = mull.StartY
            If startPoint = Single.MinValue Then
                startPoint = mull.StartX
            End If

            If endPoint = Single.MinValue Then
                endPoint = mull.EndX
            End If

            segmentADP.StartX = startPoint
            segmentADP.Width = endPoint - startPoint
            segmentADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)

            If boundingADP Is Nothing Then
                segmentADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.PercentFixed, MeasurementSizingMethodReasons.UserProvidedSize)
            End If
        End If
        Return segmentADP
    End Function

    ''' <summary>
    ''' Always returns a GenericMullADP. When EdsSystemAdp finds a system for this mull in the
    ''' group, that system becomes the ParentADP.
    ''' </summary>
    Protected Overridable Function ConstructMullADP(ByVal mull As Mull, ByVal windowgroup As AWindowGroup) As AMullADP
        Dim ParentADP As EdsSystemAdp
        ParentADP = EdsSystemAdp.GetSystemForMull(mull, windowgroup)
        If ParentADP IsNot Nothing Then
            Dim mADP As New GenericMullADP
            mADP.ParentADP = ParentADP
            Return mADP
        End If
        Return New GenericMullADP
    End Function

    ''' <summary>
    ''' The base version ignores its arguments and gives no parent.
    ''' </summary>
    Protected Overridable Function ConstructSegmentedMullADP(ByVal mull As Mull, ByVal windowgroup As AWindowGroup) As ASegmentedMullADP
        Return New GenericSegmentedMullADP
    End Function

    ''' <summary>
    ''' Same parent lookup as ConstructMullADP. boundingADP is not used here, because
    ''' SetupMullSegmentADP assigns it itself.
    ''' </summary>
    Protected Overridable Function ConstructMullSegmentADP(ByVal mull As Mull, ByVal windowgroup As AWindowGroup, ByVal boundingADP As AAdvacnedDrawingParametric) As AMullSegmentADP
        Dim ParentADP As EdsSystemAdp
        ParentADP = EdsSystemAdp.GetSystemForMull(mull, windowgroup)
        If ParentADP IsNot Nothing Then
            Dim mADP As New GenericMullSegmentADP
            mADP.ParentADP = ParentADP
            Return mADP
        End If
        Return New GenericMullSegmentADP
    End Function

End Class
