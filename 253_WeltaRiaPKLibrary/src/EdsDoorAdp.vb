' Keeps an entry door unit's parametric model in step with its assigned window. Its slab adapters
' are rebuilt from the window's slab sub-units, with an intermediate item between each pair of
' neighbouring slabs, and its prefit color is read from a question. ResetPropertyBindings
' registers the keys to sync, the IsSyncRequired functions decide whether a key is out of date,
' and the SyncFrom methods apply the change. Recalculate lays the slabs out left to right inside
' the parent frame's offsets and sizes the unit from them. It then requests a window sync and,
' unless the pass came from the parent, recalculates the parent system.
Imports System.Drawing

Public Class EdsDoorAdp
    Inherits AEdsAdp


#Region " Members "
    ''' <summary>
    ''' Slabs in window order, rebuilt by SyncFromSlabs; Recalculate positions them left to right in
    ''' this order.
    ''' </summary>
    Private mSlabs As List(Of EdsSlabAdp) = New List(Of EdsSlabAdp)
    ''' <summary>
    ''' Holds one item fewer than Slabs, so item i sits between slab i and slab i + 1 during layout.
    ''' </summary>
    Private mIntermediateItems As List(Of EdsIntermediateItem) = New List(Of EdsIntermediateItem)
    Private mPrefitColor As Color 'Color of Prefit

    ''' <summary>
    ''' Lazily built cache behind QuestionNameToParamName; stays Nothing until that property is
    ''' first read.
    ''' </summary>
    Private alQuestionNameToParamName As Dictionary(Of String, List(Of Tuple(Of String, Boolean)))

    ''' <summary>
    ''' Names used as keys in the binding tables and matched in the Select Case blocks of the sync
    ''' overrides, so a key must be spelled the same in both places.
    ''' </summary>
    Protected Structure SyncKey
        Const ParentEdsSystem As String = "Parent Entry Door System"
        Const Slabs As String = "EdsUnitAdp Slabs"
        Const PrefitColor As String = "EDS Prefit Color"
    End Structure
#End Region

    Public Sub New()
        MyBase.New()
        DrawingSettings.LayerName = "Unit"
        'Turn sync on by default
        SyncingEnabled = True

        ' Color.White is the value kept until a prefit color question is bound and synced.
        PrefitColor = Color.White 'Default to white
    End Sub

#Region " Overrides "
    Public Overrides Property Shape() As ExtendedShapes
        Get
            Return MyBase.Shape
        End Get
        Set(ByVal value As ExtendedShapes)
            ' Only Rectangle passes this check, so assigning any other shape throws instead of
            ' changing MyBase.Shape.
            If IsShapeSupported(value) Then
                MyBase.Shape = value
            Else
                Throw New NotImplementedException(String.Format("Entry Door System Unit does not support the {0} shape", value))
            End If

        End Set
    End Property

    'Returns the supported shapes for the Door Panel
    Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
        Get
            'Return an array of 'Rectangle'.
            Return New ExtendedShapes() {ExtendedShapes.Rectangle}
        End Get
    End Property

    'Checks if the door panel supports the specified shape.
    Public Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        Return SupportedShapes.Contains(SourceShape)
    End Function
#End Region

#Region "Hierarchy Properties"
    Public Shadows Property ParentADP() As EdsSystemAdp
        Get
            ' TryCast yields Nothing when the base parent is not an EdsSystemAdp, so callers see
            ' no parent in that case as well.
            Return TryCast(MyBase.ParentADP, EdsSystemAdp)
        End Get
        Set(ByVal value As EdsSystemAdp)
            MyBase.ParentADP = value
        End Set
    End Property

    Public Property Slabs() As List(Of EdsSlabAdp)
        Get
            ' Recreated on demand so a setter call with Nothing never makes the getter return
            ' Nothing.
            If mSlabs Is Nothing Then mSlabs = New List(Of EdsSlabAdp)
            Return mSlabs
        End Get
        Set(ByVal value As List(Of EdsSlabAdp))
            mSlabs = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the items stored for this Door
    ''' </summary>
    Public Property IntermediateItems() As List(Of EdsIntermediateItem)
        Get
            If mIntermediateItems Is Nothing Then
                mIntermediateItems = New List(Of EdsIntermediateItem)
            End If
            Return mIntermediateItems
        End Get
        Set(ByVal value As List(Of EdsIntermediateItem))
            mIntermediateItems = value
        End Set
    End Property

#End Region

#Region " Properties "
    Public Property PrefitColor() As Color
        Get
            Return mPrefitColor
        End Get
        Set(ByVal value As Color)
            mPrefitColor = value
        End Set
    End Property
#End Region

#Region " Property Binding implementation "
    Protected Overrides Sub ResetPropertyBindings()
        ' The base bindings are added first, and the keys below are then added alongside them.
        MyBase.ResetPropertyBindings()

        'Setup property binding between adp and window and/or data
        'Syncing this information is handled by Sync methods

        PropertyToOther.Add(SyncKey.ParentEdsSystem, AssignedWindow)
        ' Slabs has no target object; whether it needs syncing is worked out from the window's
        ' sub-units in SyncFromSlabsNeeded.
        PropertyToOther.Add(SyncKey.Slabs, Nothing)

        If AssignedWindow IsNot Nothing Then

            Dim iq As Question = AssignedWindow.QuestionGroups.FindQuestion(CStr(Nothing))

            ' The prefit color is bound only when the lookup finds a question; otherwise
            ' PrefitColor keeps its current value.
            If iq IsNot Nothing Then
                PropertyToQuestion.Add(SyncKey.PrefitColor, iq)
            End If

        End If

        ' Handled by the "Surround Adorners" cases of IsSyncRequiredForDrawing and
        ' SyncFromAssignedDrawing.
        PropertyToDrawing.Add("Surround Adorners")
    End Sub
#End Region

#Region " Sync Properties (if different from their 1 on 1 properties) "

#Region " Sync Property Names "
    ''' <summary>
    ''' Logic needs to be overridden so syncing doesn't interfere with proper timing of questions loading
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Select Case PropertyName
            Case SyncKey.ParentEdsSystem
                ' True when the windowset's ADP is not the current parent, which includes the case
                ' where the parent is not an EdsSystemAdp and ParentADP reads as Nothing.
                Return AssignedWindow IsNot Nothing AndAlso AssignedWindow.ParentWindowset IsNot Nothing AndAlso ParentADP IsNot AssignedWindow.ParentWindowset.ADP
            Case SyncKey.Slabs
                Return SyncFromSlabsNeeded()
            Case Else
                Return MyBase.IsSyncRequiredForOther(PropertyName, TargetOther)
        End Select

    End Function

    ''' <summary>
    ''' Logic needs to be overridden so syncing doesn't interfere with proper timing of questions loading
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Select Case PropertyName
            Case SyncKey.ParentEdsSystem
                ' DirectCast throws InvalidCastException if the windowset's ADP is not an
                ' EdsSystemAdp.
                ParentADP = DirectCast(AssignedWindow.ParentWindowset.ADP, EdsSystemAdp)
            Case SyncKey.Slabs
                SyncFromSlabs()
            Case Else
                MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
        End Select

    End Sub

    ''' <summary>
    ''' Check if ADP needs to be added, removed from EDSU and Intermediate items
    ''' </summary>
    Private Function SyncFromSlabsNeeded() As Boolean

        If AssignedWindow IsNot Nothing Then
            Dim windowSlabs As WindowList = AssignedWindow.SubUnits.GetByType(SubUnitTypes.Slab)
            ' A window with no slabs never asks for a rebuild, so any existing Slabs are kept as
            ' they are.
            If windowSlabs.Count = 0 Then Return False
            If windowSlabs.Count <> Me.Slabs.Count Then Return True
            ' Slabs are compared by position, so the same windows in a different order still count
            ' as out of sync.
            For index = 0 To windowSlabs.Count - 1
                If Slabs.Item(index).AssignedWindow IsNot windowSlabs.Item(index) Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function


    ''' <summary>
    ''' Throws away every slab and intermediate item and builds new ones, so no state on the old
    ''' adapters survives. Slabs must be filled first because the intermediate items are built from
    ''' them.
    ''' </summary>
    Private Sub SyncFromSlabs()
        'Recreate ADPs for EDSU
        Slabs.Clear()
        Dim slab As EdsSlabAdp, gslab As AWindow

        For Each gslab In AssignedWindow.SubUnits.GetByType(SubUnitTypes.Slab)

            slab = New EdsSlabAdp
            slab.ParentADP = Me
            ' Each slab takes this door's shape, which the Shape setter keeps at Rectangle.
            slab.Shape = Shape
            ' The window and the new slab are linked in both directions before CreateChildADPs, so
            ' the slab can reach its window while building its children.
            gslab.ADP = slab
            slab.AssignedWindow = gslab
            slab.CreateChildADPs()

            Slabs.Add(slab)
            OnSubParametricAdded(Me, slab)
        Next

        IntermediateItems.Clear()
        'Recreate ADPs for Intermediate items
        Dim intermediateItem As EdsIntermediateItem
        ' Starts at 1, so 3 slabs give 2 items. Each item is bound to the window of the slab on
        ' its right.
        For index = 1 To Slabs.Count - 1
            intermediateItem = New EdsIntermediateItem
            intermediateItem.Shape = ExtendedShapes.Rectangle
            intermediateItem.ParentADP = Me
            intermediateItem.AssignedWindow = Slabs.Item(index).AssignedWindow
            intermediateItem.SyncingEnabled = True

            ' Each item is synced and recalculated right away, so its EndX is ready when
            ' Recalculate places it.
            intermediateItem.SyncFromAssigned()
            intermediateItem.Recalculate()

            IntermediateItems.Add(intermediateItem)

            'No need to add adps to drawing of intermediateitem since it covers the entire drawing range
        Next

    End Sub
#End Region

#Region " Parametric Properties "
    Protected Overloads Overrides Function GetParametricParameters() As ParametricParameterList
        If DrawingParametersCache Is Nothing Then
            ' A new empty list is returned on each call while there is no cache, so anything added
            ' to it is not kept.
            Return New ParametricParameterList
        Else
            Return DrawingParametersCache
        End If
    End Function

    Protected Overrides Function IsSyncRequiredForDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList) As Boolean
        Select Case propertyName
            Case "Surround Adorners"
                Return IsSyncRequiredForSurroundAdorners(Me, GetParentFrame, parameters)
            Case Else
                Return MyBase.IsSyncRequiredForDrawing(propertyName, parameters)
        End Select

    End Function


    Protected Overrides Sub SyncFromAssignedDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList)
        Select Case propertyName
            Case "Surround Adorners"
                SyncSurroundAdorners(Me, GetParentFrame, parameters)
            Case Else
                MyBase.SyncFromAssignedDrawing(propertyName, parameters)
        End Select

    End Sub

#End Region

#Region " Questions "
    Protected Overrides Function IsSyncRequiredForQuestion(ByVal propertyName As String, ByVal targetQuestion As Question) As Boolean

        Select Case propertyName
            Case SyncKey.PrefitColor
                ' The question's string is turned into a Color before the comparison, so different
                ' strings for the same color do not trigger a sync.
                Return Not PrefitColor = SharedLibrary.GetColor(targetQuestion.CurrentStringValue)
            Case Else
                Return MyBase.IsSyncRequiredForQuestion(propertyName, targetQuestion)
        End Select

    End Function

    Protected Overrides Sub SyncFromAssignedQuestion(ByVal propertyName As String, ByVal targetQuestion As Question)

        Select Case propertyName
            Case SyncKey.PrefitColor
                PrefitColor = SharedLibrary.GetColor(targetQuestion.CurrentStringValue)
            Case Else
                MyBase.SyncFromAssignedQuestion(propertyName, targetQuestion)
        End Select

    End Sub
#End Region
#End Region

#Region " IParametric Interface "
    ''' <summary>
    ''' Recalculates Door adp
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal LastRecalculationSource As AAdvacnedDrawingParametric, _
                                     ByVal RecalculationDirection As RecalculationDirections)
        If HistoryEnabled Then
            ' Logs the type name and direction of every pass while history is on, including passes
            ' that exit early below.
            AddPkLogEntry(CreatePkLogEntry(Me.GetType().Name.ToString(), RecalculationDirection.ToString(), "Recalculate"))
        End If

        'Need to turn off drawing during recalculation because Height and Width calls are triggered but shape is unknown before recalc, causing crash
        DrawParametric = False

        ' Early exits below happen before the base recalculation and parent propagation, so
        ' nothing downstream runs for an unplaced or invalid door.
        Dim doorFrameAdp As EdsFrameAdp = GetParentFrame()
        If doorFrameAdp Is Nothing Then Exit Sub

        'Check if Slabs and IntermediateItems are valid to recalculated
        'If  not valid to recalculate, get out of recalculation procedure
        For Each slab As EdsSlabAdp In Slabs
            ' A single invalid slab or intermediate item stops the whole pass and leaves every
            ' position unchanged.
            If Not slab.IsValidToRecalculate() Then Exit Sub
        Next

        For Each intermediateItem As EdsIntermediateItem In IntermediateItems
            If Not intermediateItem.IsValidToRecalculate() Then Exit Sub
        Next

        Dim doorFrameOffset As OffsetSettings = doorFrameAdp.DoorFrameOffsets

        If RecalculationDirection = RecalculationDirections.FromParent Then
            If Me.ParentADP Is Nothing Then
                ' A FromParent pass needs a parent; without one it throws rather than laying out
                ' slabs.
                Throw New NotSupportedException("Parent ADP Expected")
            End If

            ' Example: StartX 0, prefit left offset 1 and frame left offset 2 put the first slab
            ' at 3. If that slab ends at 40 with prefit right offset 1, the cursor moves to 41.
            ' The item after it starts at 41, and its EndX, say 45, becomes where the next slab's
            ' left offset is added.
            Dim slabX As Double = StartX
            Dim slab As EdsSlabAdp = Nothing
            Dim intermediateItem As EdsIntermediateItem = Nothing
            For index = 0 To Slabs.Count - 1
                slab = Slabs.Item(index)
                slabX += slab.CalculationSpecifications.Prefit.LeftSideOffset
                ' The frame's left offset applies only to the first slab of the frame's first
                ' unit; doors further right start straight after the previous unit.
                If index = 0 AndAlso doorFrameAdp.Units.First Is Me Then
                    slabX += doorFrameOffset.LeftSideOffset
                End If
                slab.StartX = slabX
                ' All slabs share one bottom line: the door's StartY raised by the slab's prefit
                ' bottom offset and the frame's bottom offset.
                slab.StartY = StartY + slab.CalculationSpecifications.Prefit.BottomOffset + doorFrameOffset.BottomOffset

                'FromParent -- slabs
                slab.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)

                slabX = slab.EndX + slab.CalculationSpecifications.Prefit.RightSideOffset

                ' The last slab has no item after it, because there is one item fewer than slabs.
                If IntermediateItems.Count > index Then
                    intermediateItem = IntermediateItems.Item(index)
                    intermediateItem.StartX = slabX
                    intermediateItem.StartY = slab.StartY

                    ' EndX is read right after StartX is set and the item is not recalculated
                    ' here, so the next slab starts at whatever EndX reports at this point.
                    slabX = intermediateItem.EndX


                End If

                'Ideally Sync to question should be done here
                'But depending which direction the calculation needs to be up/down - need to do sync inside calc loop


            Next
        End If


        '---------------------------------------------------------------------------------------------
        'Set Unit Width Based on Slab ADP
        '---------------------------------------------------------------------------------------------
        If Slabs.Count > 0 Then

            ' Example: last prefit EndX 90 and StartX 0 give width 90. If this is the frame's last
            ' unit and its right offset is 2, the width becomes 92.
            Width = Slabs.Item(Slabs.Count - 1).PrefitAdp.EndX - Me.StartX
            If doorFrameAdp.Units.Last Is Me Then
                Width += doorFrameOffset.RightSideOffset
            End If

            ' Height comes from the first slab only, which assumes all slabs share the prefit
            ' height.
            Height = Slabs.First.PrefitAdp.Height + doorFrameOffset.HeightOffset
        End If

        ' Runs after Width and Height are set, so the base logic sees the sizes taken from the
        ' slabs.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

        ' A pass that came from the parent is not sent back to it, which stops the parent and door
        ' from calling each other in a loop.
        If ParentADP IsNot Nothing AndAlso RecalculationDirection <> RecalculationDirections.FromParent Then
            ParentADP.Recalculate(Me, RecalculationSource, RecalculationDirections.FromChild)
        End If
    End Sub
#End Region

#Region "IDispose"

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New EdsDoorAdp
    End Function

    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)

        Dim sourceADP As EdsDoorAdp = TryCast(SourceObject, EdsDoorAdp)

        If sourceADP Is Nothing Then Exit Sub

        ' The source's own slab and item objects are added, not copies, and each has its ParentADP
        ' moved to this door.
        Slabs.Clear()
        For Each slab As EdsSlabAdp In sourceADP.Slabs
            Slabs.Add(slab)
            slab.ParentADP = Me
        Next

        IntermediateItems.Clear()
        For Each intermediateItem As EdsIntermediateItem In sourceADP.IntermediateItems
            IntermediateItems.Add(intermediateItem)
            intermediateItem.ParentADP = Me
        Next
    End Sub

#End Region

#Region " Children Recursive Requests "
    ''' <summary>
    ''' Returns an array of all child ADPs including all intermediate items and slabs
    ''' </summary>
    ''' <param name="searchRecursively">True to look deep into all the children of its children.
    ''' False to only return the children shallow (1 level deep).</param>
    ''' <returns>Array of child adps.</returns>
    Public Overrides Function GetChildADPs(ByVal searchRecursively As Boolean) As AAdvacnedDrawingParametric()
        ' Base children come first, then each slab with its descendants right after it when
        ' recursive, then the intermediate items in the same way.
        Dim result As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(searchRecursively))

        Dim slab As AAdvacnedDrawingParametric
        For Each slab In Slabs
            result.Add(slab)
            If searchRecursively Then result.AddRange(slab.GetChildADPs(searchRecursively))
        Next

        Dim item As AAdvacnedDrawingParametric
        For Each item In Me.IntermediateItems
            result.Add(item)
            If searchRecursively Then result.AddRange(item.GetChildADPs(searchRecursively))
        Next

        Return result.ToArray
    End Function
#End Region

#Region " Drawing Layers"
    ''' <summary>
    ''' Returns a list containing layers for 'Door Unit'.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList

        Dim arrChildrenLayers As New ArrayList
        ' With children drawing on, every direct child supplies layers. Otherwise only the
        ' intermediate items do, and the door adds none of its own.
        If DrawChildrenParametrics Then
            Dim child As AAdvacnedDrawingParametric
            For Each child In GetChildADPs(False)
                ' The same ByRef oALLayers is passed to each child, so every child sees what
                ' earlier children put into it.
                arrChildrenLayers.AddRange(child.DrawMeLayers(oALLayers))
            Next
        Else
            'Slabs do not have layers, but intermediate items do
            Dim child As AAdvacnedDrawingParametric
            For Each child In Me.IntermediateItems
                arrChildrenLayers.AddRange(child.DrawMeLayers(oALLayers))
            Next
        End If

        Return arrChildrenLayers
    End Function
#End Region

#Region " GetParent"
    Public Function GetParentFrame() As EdsFrameAdp

        ' Returns the first frame of the parent system whose Units contain this door, and Nothing
        ' when there is no parent or no frame holds it.
        If ParentADP Is Nothing Then Return Nothing

        For Each frame As EdsFrameAdp In ParentADP.DoorFrameAdps
            If frame.Units.Contains(Me) Then Return frame
        Next
        Return Nothing
    End Function


#End Region

#Region " Question to param sync "
    ''' <summary>
    ''' Gets the name for the question to D3 parameter name dictionary for this door panel
    ''' </summary>
    ''' <value>Gets the table of questions to params</value>
    ''' <remarks>Key is the question name</remarks>
    ' The frame offset questions whose answers feed the frame's offset and thickness parameters (named as those
    ' parameters).
    Private Const QFrameSillOffset As String = "Frame Sill Offset"
    Private Const QFrameHeadOffset As String = "Frame Head Offset"
    Private Const QFrameLeftSideOffset As String = "Frame Left Side Offset"
    Private Const QFrameRightSideOffset As String = "Frame Right Side Offset"

    Private ReadOnly Property QuestionNameToParamName() As Dictionary(Of String, List(Of Tuple(Of String, Boolean)))
        Get
            ' Built once on first read; later reads return the same dictionary.
            If alQuestionNameToParamName Is Nothing Then
                alQuestionNameToParamName = New Dictionary(Of String, List(Of Tuple(Of String, Boolean)))

                ' D3: Frame Color
                AddFrameColorQuestionToParamName(alQuestionNameToParamName)

                ' Each offset question maps to two parameters, its offset and the matching
                ' thickness, both with True. Assigning through the indexer replaces any entry
                ' already stored under that key.
                If Len(QFrameSillOffset) > 0 Then
                    ' D3: Frame Sill Offset
                    alQuestionNameToParamName(QFrameSillOffset) = New List(Of Tuple(Of String, Boolean))
                    alQuestionNameToParamName(QFrameSillOffset).Add(New Tuple(Of String, Boolean)("Frame Sill Offset", True))
                    alQuestionNameToParamName(QFrameSillOffset).Add(New Tuple(Of String, Boolean)("Frame Sill Thickness", True))
                End If

                If Len(QFrameHeadOffset) > 0 Then
                    ' D3: Frame Head Offset
                    alQuestionNameToParamName(QFrameHeadOffset) = New List(Of Tuple(Of String, Boolean))
                    alQuestionNameToParamName(QFrameHeadOffset).Add(New Tuple(Of String, Boolean)("Frame Head Offset", True))
                    alQuestionNameToParamName(QFrameHeadOffset).Add(New Tuple(Of String, Boolean)("Frame Head Thickness", True))
                End If

                If Len(QFrameLeftSideOffset) > 0 Then
                    ' D3: Frame Left Side Offset
                    alQuestionNameToParamName(QFrameLeftSideOffset) = New List(Of Tuple(Of String, Boolean))
                    alQuestionNameToParamName(QFrameLeftSideOffset).Add(New Tuple(Of String, Boolean)("Frame Left Side Offset", True))
                    alQuestionNameToParamName(QFrameLeftSideOffset).Add(New Tuple(Of String, Boolean)("Frame Left Side Thickness", True))
                End If

                If Len(QFrameRightSideOffset) > 0 Then
                    ' D3: Frame Right Side Offset
                    alQuestionNameToParamName(QFrameRightSideOffset) = New List(Of Tuple(Of String, Boolean))
                    alQuestionNameToParamName(QFrameRightSideOffset).Add(New Tuple(Of String, Boolean)("Frame Right Side Offset", True))
                    alQuestionNameToParamName(QFrameRightSideOffset).Add(New Tuple(Of String, Boolean)("Frame Right Side Thickness", True))
                End If

            End If
            Return alQuestionNameToParamName
        End Get
    End Property

    ''' <summary>
    ''' Synchronizes parametric params to current questions
    ''' </summary>
    ''' <param name="drawingInfo">Drawing Parameter properties</param>
    ''' <remarks>Called after recalculation directions between adapter and window</remarks>
    Public Overrides Sub SyncStandardQuestionsToDrawingParams(ByRef drawingInfo As WeltaRia.PKLibrary.DrawingInformation)
        ' The base mappings are synced first, and then this door's frame color and offset
        ' mappings.
        MyBase.SyncStandardQuestionsToDrawingParams(drawingInfo)

        ' Sync door panel's standard questions
        SyncQuestionsToDrawingParams(drawingInfo, QuestionNameToParamName)

    End Sub

#End Region

End Class
