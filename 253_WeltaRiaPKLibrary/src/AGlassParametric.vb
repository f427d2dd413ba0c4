Option Strict Off
Imports DorroTo.RenderControl
Imports System.Xml
Imports WeltaRia
Imports System.Drawing.Drawing2D

''' ****************************************************************************************************
''' <summary>Defines properties and functionality for a Glass object within the PowerKEY EUEFs model (.591).</summary>
''' <remarks>Cumulative refinement of te PowerKEY Graphical Language.</remarks>
''' ****************************************************************************************************
Public MustInherit Class AGlassParametric
    Inherits AEUEFParametric

    'Declarations
#Region "Declarations"

    'Defines the Daylight Opening ADP for the glass
    Private oDLO As AAdvacnedDrawingParametric = New GeneralShapeParametric

    'The following variables are only valid during recalculation.
    '   They should be considered to be cruft during any other
    '   portion of the runtime lifecycle
    Private bGrilleUpdateNeeded As Boolean = True
    ''' <summary>
    ''' SyncGrilleBarsFromAssigned replaces the contents with Clear and AddRange. The list
    ''' instance stays the same, so no GrilleBars change event is raised on a resync.
    ''' </summary>
    Private oGrilleBars As New List(Of AGrilleBarParametric)
    Private bTDLGrillesApplied As Boolean = False
    ''' <summary>
    ''' This is Nothing until lites are first generated or loaded; after that, an empty array
    ''' means no lites. Drawing and serialization treat Nothing and empty alike.
    ''' </summary>
    Private oTDLLites As AGlassParametric() = Nothing

    'The following variable is used for determining if a Glass Facet
    '   update is required during syncs.  Not to be confused with the 
    '   ADPComps property changed event.
    Private bGlassRequiresSyncing As Boolean = False

    'The following variables are used to determine if the TDL components 
    '   are required to be updated
    Private oTDLSyncCompareComponents As New List(Of IComponent)

#End Region

    ''' ****************************************************************************************************
    ''' <summary>Sets up the daylight opening and the subunit attributes of the glass.</summary>
    ''' ****************************************************************************************************
    Public Sub New()
        DLO.CloseShape = True
        DLO.FillStyle = Primes.PrimeFill.Solid
        DLO.DrawingSettings.LayerName = "Daylight Opening"
        ' The creation attributes mark this as a Glass subunit named "Glass", matching the
        ' SubUnitType override.
        SubUnitCreationAttributes.SubUnitType = SubUnitTypes.Glass
        SubUnitCreationAttributes.SubUnitName = "Glass"
    End Sub

    'Properties
#Region "Properties"

    ''' ****************************************************************************************************
    ''' <summary>Properites the DLO of the glass.</summary>
    ''' ****************************************************************************************************
    Public Property DLO() As AAdvacnedDrawingParametric
        Get
            Return oDLO
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            ' The check compares references. Assigning the same instance raises no event,
            ' while assigning an equal but separate object does.
            If oDLO Is value Then Exit Property
            oDLO = value
            OnPropertyChanged("DLO")
        End Set
    End Property

    ''' ****************************************************************************************************
    ''' <summary>Provides access to a grille's inherent update property</summary>
    ''' <remarks>It is important that this update property is being handled successfully. This 
    ''' property must be set till the grilles have not synced, post that it should be chaneged to 
    ''' True</remarks>
    ''' ****************************************************************************************************
    Protected Property GrilleUpdateNeeded() As Boolean
        Get
            Return bGrilleUpdateNeeded
        End Get
        Set(ByVal value As Boolean)
            ' Setting the current value again raises no event. The other Boolean flags follow
            ' the same rule.
            If bGrilleUpdateNeeded = value Then Exit Property
            bGrilleUpdateNeeded = value
            OnPropertyChanged("GrilleUpdateNeeded")
        End Set
    End Property

    ''' ****************************************************************************************************
    ''' <summary>Provides access to a TDL grille.</summary>
    ''' <remarks>It must be noted that this property is being provided to maintain the TDL grille 
    ''' updates on the glass directly. I.e. the TDL grilles and this property are a one-to-one map of 
    ''' the assigned TDL grille pattern of the window.</remarks>
    ''' ****************************************************************************************************
    Public Property GrilleBars() As List(Of AGrilleBarParametric)
        Get
            Return oGrilleBars
        End Get
        Protected Set(ByVal value As List(Of AGrilleBarParametric))
            ' Only a different list instance raises the event. Clear, Add or AddRange on the
            ' current list, as done during grille syncs and loading, does not.
            If oGrilleBars Is value Then Exit Property
            oGrilleBars = value
            OnPropertyChanged("GrilleBars")
        End Set
    End Property


    ''' ****************************************************************************************************
    ''' <summary>Provides access to the grille flag to determine if TDL grilles were applied or not.</summary>
    ''' ****************************************************************************************************
    Public Property TDLGrillesApplied() As Boolean
        Get
            Return bTDLGrillesApplied
        End Get
        Set(ByVal value As Boolean)
            If bTDLGrillesApplied = value Then Exit Property
            bTDLGrillesApplied = value
            OnPropertyChanged("TDLGrillesApplied")
        End Set
    End Property

    ''' ****************************************************************************************************
    ''' <summary>Provides access to rectangles that are joined by Tilted TDL Grilles.</summary>
    ''' <remarks>This is essentially a subset of the ActiveGlass
    ''' This above subset result is used to produce syncable rectangles by appending a TDL Glass to the 
    ''' existing GENERATEDGLASS of classname Glass.</remarks>
    ''' ****************************************************************************************************
    Public Property TDLLites() As AGlassParametric()
        Get
            Return oTDLLites
        End Get
        Protected Set(ByVal value As AGlassParametric())
            ' The check compares references. GenerateTDLLites always assigns a new array, so
            ' the event fires every time it runs.
            If oTDLLites Is value Then Exit Property
            oTDLLites = value
            OnPropertyChanged("TDLLites")
        End Set
    End Property

    ''' ****************************************************************************************************
    ''' <summary>Provides access to an internal flag which triggers glass synchroniation updates.</summary>
    ''' <remarks>
    ''' This flag can be triggered when appropriate to force a reconciliation of this ADPs glass with the 
    ''' parent series object.
    ''' </remarks>
    ''' ****************************************************************************************************
    Public Property GlassRequiresSyncing() As Boolean
        Get
            Return bGlassRequiresSyncing
        End Get
        Set(ByVal Value As Boolean)
            If bGlassRequiresSyncing = Value Then Exit Property
            bGlassRequiresSyncing = Value
            OnPropertyChanged("GlassRequiresSyncing")
        End Set
    End Property

    ''' ****************************************************************************************************
    ''' <summary>
    ''' Holds the components that are used to compare if a TDL update is required.
    ''' </summary>
    ''' ****************************************************************************************************
    Private ReadOnly Property TDLSyncCompareComponents() As List(Of IComponent)
        Get
            Return oTDLSyncCompareComponents
        End Get
    End Property


#End Region

    'Methods
#Region "Methods"

    ''' ****************************************************************************************************
    ''' <summary>Calculates the sectioned lites that the grille bars cut from this glass.</summary>
    ''' <returns>The lites as an array of ADPs.</returns>
    ''' ****************************************************************************************************
    Public Function GetGrilleLites() As AAdvacnedDrawingParametric()

        ' Each bar cuts every lite produced by the bars before it. The work starts from a
        ' clone rather than Me, and with no bars the result is that single clone.
        Dim outAdps As New List(Of AAdvacnedDrawingParametric)
        Dim horizontalBars As New List(Of AGrilleBarParametric)
        Dim cutBarPoints As New List(Of PointD)

        'Add self as first lite to evaluate against
        outAdps.Add(Clone())

        'order the bars: full bisections first, then partial bisections
        For Each elem As AGrilleBarParametric In GrilleBars
            ' Pass one takes full bisections, pass two partial bisections, pass three bars of
            ' any other type. Full cuts therefore reach the pane before partial ones, and bars
            ' keep their list order within each pass.
            If elem.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.FullBisection Then
                horizontalBars.Add(elem)
            End If
        Next
        For Each elem As AGrilleBarParametric In GrilleBars
            If Not horizontalBars.Contains(elem) _
                        AndAlso elem.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.PartialBisection Then
                horizontalBars.Add(elem)
            End If
        Next

        'Add any remaining bars
        For Each elem As AGrilleBarParametric In GrilleBars
            If Not horizontalBars.Contains(elem) Then
                horizontalBars.Add(elem)
            End If
        Next

        'Foreach bar in the ordered criteria ...
        For Each bar As AGrilleBarParametric In horizontalBars
            ' Example: a vertical and a horizontal full bar across a rectangle give 2 lites
            ' after the first bar and 4 after the second.
            Dim adpAccumulator As New List(Of AAdvacnedDrawingParametric)
            ' Cut points are shared by all lites for the current bar and start empty for each
            ' new bar.
            cutBarPoints.Clear()

            'Foreach graphic lite in the pattern created thus far, (start with self).
            For Each adp As AAdvacnedDrawingParametric In outAdps
                ' 0.1 is the tolerance passed to the subdivision. An empty result means this
                ' bar does not cut this lite.
                Dim subBoxes As AAdvacnedDrawingParametric() = adp.GetSubdividedADP(bar, 0.1, cutBarPoints)

                'If the element was changed, then add the resultant elements to the accumulator, otherwise use the existing element
                If subBoxes.Length > 0 Then
                    ' Each new piece is sorted clockwise before any later bar subdivides it.
                    For Each box As AAdvacnedDrawingParametric In subBoxes
                        'Before working from this lite, sort its components clockwise.
                        box.SortComponentsClockwise()
                        adpAccumulator.Add(box)
                    Next
                Else
                    ' An uncut lite is carried forward unchanged, so later bars can still cut
                    ' it.
                    adpAccumulator.Add(adp)
                End If
            Next

            'Set the cutBoxes as the accumualted boxes.
            outAdps = adpAccumulator
        Next

        'Return the output
        Return outAdps.ToArray()

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Handles Generating Syncable TDL Lites.</summary>
    ''' <remarks>This is preferred way to sync glass based TDL ADPs to their comp seris at this time
    ''' as it maintains consistent property values between the lites and their parent objects.</remarks>
    ''' ****************************************************************************************************
    Public Function GenerateTDLLites() As Boolean

        'Set initial paramaters and clear output list
        Dim InputLites As AAdvacnedDrawingParametric() = {}

        'Set initial paramaters and clear output list
        Dim lstOutLites As New List(Of AGlassParametric)

        'If Grilles have been applied, then get the grille lites.
        If TDLGrillesApplied Then
            ' Without TDL grilles InputLites stays empty and the loop does nothing. Every
            ' existing lite is then removed and TDLLites ends as an empty array, not Nothing.
            InputLites = GetGrilleLites()
        End If

        ' An empty array has upper bound -1, so the body never runs.
        For lLiteIndex As Integer = 0 To InputLites.GetUpperBound(0)
            Dim adpLite As AAdvacnedDrawingParametric = InputLites(lLiteIndex)

            Dim tdlLite As AGlassParametric = Nothing
            ' Existing lites are matched by position: lite i from GetGrilleLites reuses
            ' TDLLites(i) and keeps that object. Only positions beyond the old array get new
            ' objects.
            If TDLLites IsNot Nothing _
                    AndAlso lLiteIndex <= TDLLites.GetUpperBound(0) Then
                tdlLite = TDLLites(lLiteIndex)
            End If

            If tdlLite IsNot Nothing Then
                'If a tdl lite was already existing, then get values to the existing one.
                tdlLite.SimpleCopyFromExisting(adpLite)
                ' The lite takes the new shape first and is then recalculated with this glass
                ' as parent.
                tdlLite.Recalculate(Me, Me, RecalculationDirections.FromParent)
                lstOutLites.Add(tdlLite)
            Else
                'If a tdlLite is not existing, then create a new one.

                'First, give the new one the values of the lite being analized
                tdlLite = New GenericGlassParametric
                tdlLite.SimpleCopyFromExisting(adpLite)
                tdlLite.Recalculate(Me, Me, RecalculationDirections.FromParent)

                'Then, set this ADP as the ParentADP.
                tdlLite.ParentADP = Me
                ' The new lite is shaped, recalculated and given this glass as ParentADP
                ' before OnSubParametricAdded runs, so the add step sees a complete child.
                lstOutLites.Add(tdlLite)

                'Save away the child DO Offset settings of the tdl lite.
                Dim savedOffsetSettings As OffsetSettings = tdlLite.DLO.AssignedOffsetSettings.Clone

                'Then, use the standard ADP sub add process to set everything as dvelivered.
                OnSubParametricAdded(Me, tdlLite)

                'Reset the lite values as the previous ones that were saved away (otherwise, overfeed).
                tdlLite.DLO.AssignedOffsetSettings = OffsetSettings.EmptyOffsetSettings
                ' The offsets captured before the add are compared with the empty settings now
                ' forced on the lite's DLO. A second recalculation runs only when they differ,
                ' rebuilding the DLO with no offset.
                If savedOffsetSettings <> tdlLite.DLO.AssignedOffsetSettings Then
                    tdlLite.Recalculate(Me, Me, RecalculationDirections.FromParent)
                End If

            End If

            'Set the name of the lite
            tdlLite.SubUnitCreationAttributes.SubUnitName = "TDL Lite #" + (lLiteIndex + 1).ToString
            ' Names are 1-based by position: index 0 becomes "TDL Lite #1". This runs for
            ' reused and new lites alike, so a reused lite takes the name of its new position,
            ' and the name is pushed to the assigned object with an event.
            tdlLite.SyncToAssignedOtherWithEvent("SubUnitName", tdlLite.SubUnitCreationAttributes.SubUnitName)

        Next

        'If necessary, remove the not used lites.
        If TDLLites IsNot Nothing AndAlso TDLLites.Length > lstOutLites.Count Then
            ' Lites past the new count are removed as sub parametrics before the array is
            ' replaced. Example: when 6 lites shrink to 4, indexes 4 and 5 are removed.
            For Cnt As Integer = lstOutLites.Count To TDLLites.GetUpperBound(0)
                OnSubParametricRemoved(TDLLites(Cnt))
            Next
        End If

        'Assign the lite array and exit.
        TDLLites = lstOutLites.ToArray

        ' Assigning a new array always raises the TDLLites change event. The result is always
        ' True.
        Return True

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Generates a Glass object of type WeltaRia.Glass, from the current glass object.</summary>
    ''' <returns>An WeltaRia.Glass object with the same values as the existing glass object.</returns>
    ''' <remarks>This method is invoked when syncing back to the AWindow.</remarks>
    ''' ****************************************************************************************************
    Public Function GenerateZALDETIAGlass() As WeltaRia.Glass

        'Create a glass object of type WeltaRia.Glass from the DP
        Dim objReturnGlass As New WeltaRia.Glass

        ' Facing is not set here; UpdateZALDETIAGlass sets GlassFacing. Segments come from the
        ' components as they are, without the reverse-radius conversion UpdateZALDETIAGlass
        ' applies.
        objReturnGlass.StartX = StartX
        objReturnGlass.StartY = StartY
        objReturnGlass.Width = Width
        objReturnGlass.Height = Height
        objReturnGlass.GlassShape = Shape

        'Iterate through the current list of components and convert each component to segment using the
        'public "GenerateSegment" method provider by the component. The newly created WeltaRia.Segment
        'is added to Glass.GlassSegments

        For Each cmp As IComponent In Components
            objReturnGlass.GlassSegments.Add(cmp.GenerateSegment)
        Next

        'Similarly, create a daylight opening object from daylight opening component and populate the glass 
        'object with the DO related properties of the daylight opening component.

        objReturnGlass.DOStartX = DLO.StartX
        ' DLO must not be Nothing here.
        objReturnGlass.DOStartY = DLO.StartY
        objReturnGlass.DOWidth = DLO.Width
        objReturnGlass.DOHeight = DLO.Height

        'Iterate through the DO components to generate segments using the new 
        'GenerateSegment public method.

        For Each cmp As IComponent In DLO.Components
            objReturnGlass.DOSegments.Add(cmp.GenerateSegment)
        Next

        Return objReturnGlass

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Updates a passed in WeltaRia.Glass object to be equivalent to the current glass object.</summary>
    ''' <param name="SourceGlass">The glass object that needs to be updated, prior to syncing back to the AWindow.</param>
    ''' <returns>True/False depending on success/failure of operation.</returns>
    ''' <remarks>This method is invoked when syncing back to the AWindow.</remarks>
    ''' ****************************************************************************************************
    Public Function UpdateZALDETIAGlass(ByVal SourceGlass As WeltaRia.Glass) As Boolean

        'Create a glass object of type WeltaRia.Glass from the existing ADP.
        '   The existing object will be used to set values for the incoming glass object.
        Dim objExistingGlass As WeltaRia.Glass = Me.GenerateZALDETIAGlass

        'Now, set values for the incoming glass object based on the existing ADP.
        SourceGlass.StartX = StartX
        ' SourceGlass is overwritten in place. Both segment lists are cleared before being
        ' refilled, so repeated syncs do not accumulate segments. The result is always True.
        SourceGlass.StartY = StartY
        SourceGlass.Width = Width
        SourceGlass.Height = Height
        SourceGlass.GlassShape = Me.Shape
        SourceGlass.GlassFacing = Me.Facing

        'Empty out the GlassSegments collection of the incoming glass.
        SourceGlass.GlassSegments.Clear()

        'Iterate through the current list of components and convert each component to segment by 
        'using the method "GenerateSegment" provider by the component.
        For Each Existingcmp As IComponent In Components

            Dim GenCmpt As IComponent = Existingcmp

            'IF THERE IS A REVERSE RADIUS COMPONENT, THEN CONVERT IT TO A LINE COMPONENT APPROPRIATE FOR SEGMENT GENERATION.
            If Existingcmp.ComponentType = ComponentTypes.Radius AndAlso CType(Existingcmp, RadiusComponent).SweepAngle < 0 Then
                ' A radius with a negative sweep is replaced by the line from
                ' GenerateReverseLine before its segment is generated. Zero and positive
                ' sweeps pass through unchanged.
                GenCmpt = CType(Existingcmp, RadiusComponent).GenerateReverseLine
            End If

            'BUILDING THE GLASS IN SERIES LEVEL THE "WeltaRia.GlassSegment" GENERATION
            SourceGlass.GlassSegments.Add(GenCmpt.GenerateSegment)
        Next

        'Similarly, populate DO related coordinates and dimensions, such as DOStartX

        SourceGlass.DOStartX = DLO.StartX
        SourceGlass.DOStartY = DLO.StartY
        SourceGlass.DOWidth = DLO.Width
        SourceGlass.DOHeight = DLO.Height

        'Empty out the DO components collection of the incoming glass.
        SourceGlass.DOSegments.Clear()



        'Iterate through the DO components to generate segments using the new 
        'GenerateSegment public method.

        'BUILDING THE GLASS IN SERIES LEVEL THE "DOSegments" GENERATION
        For Each Existingcmp As IComponent In DLO.Components

            Dim GenCmpt As IComponent = Existingcmp
            'IF THERE IS A REVERSE RADIUS COMPONENT, THEN CONVERT IT TO A LINE COMPONENT APPROPRIATE FOR SEGMENT GENERATION.
            If Existingcmp.ComponentType = ComponentTypes.Radius AndAlso CType(Existingcmp, RadiusComponent).SweepAngle < 0 Then
                ' The DO segments follow the same reverse-radius rule as the glass segments.
                GenCmpt = CType(Existingcmp, RadiusComponent).GenerateReverseLine
            End If

            SourceGlass.DOSegments.Add(GenCmpt.GenerateSegment)

        Next

        'Finally, return
        Return True

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Empties the binding dictionary, and then sets new properties to bind between this ADP and the assigned object.</summary>
    ''' <remarks>This method overrides the ParametricADP version to bind the window grilles pattern grille bars
    ''' and glass to this object.</remarks>
    ''' ****************************************************************************************************
    Protected Overrides Sub ResetPropertyBindings()

        ' The base call runs first. The four names added after it are the ones the sync
        ' overrides below act on, each bound with no target object.
        MyBase.ResetPropertyBindings()

        PropertyToOther.Add("Glass", Nothing)
        PropertyToOther.Add("GrillesUpdated", Nothing)

        'Add the window grille lite to the BindingDictionary
        PropertyToOther.Add("GrilleBars", Nothing)
        PropertyToOther.Add("TDLGrillesApplied", Nothing)

    End Sub

    ''' ****************************************************************************************************
    ''' <summary>Performs sync events to handle grilles when the source name is 'GlassUpdated' here.</summary>
    ''' <param name="PropertyName">A string that represents the typeof the parameter. (e.g. "X" to represent an X parameter)</param>
    ''' <param name="TargetObject">The object that this property will send updates to.</param>
    ''' <remarks>This method overrides the ParametricADP version to include grille syncing events as well.</remarks>
    ''' ****************************************************************************************************
    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)

        'First, trigger the ParametricADP implementation, as source name variable is returned by reference
        MyBase.SyncToAssignedOther(PropertyName, TargetObject)

        ' Only "Glass" needs extra work here; every other name is handled by the base call
        ' alone.
        Select Case PropertyName
            Case "Glass"
                'Sync to all Glass Segments
                For Each LoopGlass As WeltaRia.Glass In AssignedWindow.glass
                    ' Every glass on the assigned window receives this pane's shape and DO
                    ' values, not just one matching glass.
                    UpdateZALDETIAGlass(LoopGlass)
                Next

        End Select

    End Sub

    ''' ****************************************************************************************************
    ''' <summary>Performs event triggering for dependent actions based on changes to parameters in the source objects.</summary>
    ''' <param name="PropertyName">A string that represents the typeof the parameter. (e.g. "X" to represent an X parameter).</param>
    ''' <param name="TargetOther">The object whose parameters triggered this method call.</param>
    ''' <remarks>This method overrides the ParametricADP version to include grille accounting tasks as well.</remarks>
    ''' ****************************************************************************************************
    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)

        'First, trigger the ParametricADP implementation, as source name variable is returned by reference
        MyBase.SyncFromAssignedOther(PropertyName, TargetOther)

        Select Case PropertyName

            Case "GrillesUpdated"
                ' This flag only decides whether the next GrilleBars notification rebuilds the
                ' bars.
                GrilleUpdateNeeded = True

            Case "GrilleBars"
                'Ensure grilles updated since last sync before attempting to sync again
                If GrilleUpdateNeeded Then
                    ' Passing Nothing makes SyncGrilleBarsFromAssigned rebuild the bars from
                    ' the assigned window, and the TDL lites with them.
                    SyncGrilleBarsFromAssigned(Nothing)
                End If

            ' The flag is cleared first, so any assigned type other than Window leaves TDL
            ' grilles off.
            Case "TDLGrillesApplied"
                'Reset the window's grille flag and update as needed.
                TDLGrillesApplied = False

                Select Case AssignedType
                    Case ADPAssignedItemTypes.Window

                        'If Window was directly assigned, then determine if TDL grilles are applied
                        Dim oAWindow As AWindow = AssignedWindow

                        'Get the parent window
                        Do While oAWindow.ParentWindow IsNot Nothing
                            ' The grille applicator is read from the topmost parent window.
                            ' The TDL test is a case-sensitive substring match on DisplayName.
                            oAWindow = oAWindow.ParentWindow
                        Loop

                        'Check if grill pattern has TDL keyword
                        If oAWindow.Grilleapp IsNot Nothing AndAlso oAWindow.Grilleapp.DisplayName.Contains("TDL") Then
                            'Set grille flag to true for TDL grille pattern
                            TDLGrillesApplied = True
                        End If

                End Select

        End Select

    End Sub

    ''' ****************************************************************************************************
    ''' <summary>Provides available logic for comparing sync status of objects or their parameters.</summary>
    ''' <param name="PropertyName">A string that represents the type of the parameter. (e.g. "X" to represent an X parameter).</param>
    ''' <param name="TargetOther">The object this object is assigned to.</param>
    ''' <returns>True/False depending on the sync status of the child and its parent.</returns>
    ''' ****************************************************************************************************
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean

        'First, trigger the ParametricADP implementation, as source name variable is returned by reference
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then
            ' A base-level difference short-circuits the checks below.
            Return True
        End If

        Dim intCurrentGrillBarCount As Integer
        Dim bCurrentTDLGrilleApplied As Boolean

        Select Case PropertyName

            Case "Glass"
                ' This reports the flag that every EUEFManagerRecalculate sets to True.
                Return GlassRequiresSyncing

            Case "GrilleBars"
                'Check if number of grille bars are same
                intCurrentGrillBarCount = 0
                If AssignedWindow.Grillepattern IsNot Nothing Then
                    ' A missing pattern counts as zero bars, so an empty GrilleBars list is
                    ' then in sync.
                    intCurrentGrillBarCount = AssignedWindow.Grillepattern.GrilleBars.Count
                End If

                ' GenerateGrilleBarsFromAssigned drops bars that fail LoadFromGrilleBar. Such
                ' a bar keeps the counts unequal, so this check keeps reporting that a sync is
                ' required.
                If GrilleBars.Count <> intCurrentGrillBarCount Then Return True

                'Now, check if the current Grille object had TDL applicator (bTDLGrillesApplied = True)
                bCurrentTDLGrilleApplied = False

                ' Unlike the TDLGrillesApplied case below, this reads Grilleapp from the
                ' assigned window itself, not from its topmost parent.
                If AssignedWindow.Grilleapp IsNot Nothing AndAlso AssignedWindow.Grilleapp.DisplayName.Contains("TDL") Then
                    bCurrentTDLGrilleApplied = True
                End If

                If TDLGrillesApplied <> bCurrentTDLGrilleApplied Then Return True

            Case "TDLGrillesApplied"
                bCurrentTDLGrilleApplied = False

                Select Case AssignedType
                    Case ADPAssignedItemTypes.Window

                        'If Window was directly assigned, then determine if TDL grilles are applied
                        Dim oAWindow As AWindow = AssignedWindow

                        'Get the parent window
                        Do While oAWindow.ParentWindow IsNot Nothing
                            ' This uses the same topmost-parent rule as SyncFromAssignedOther.
                            oAWindow = oAWindow.ParentWindow
                        Loop

                        'Check if grill pattern has TDL keyword
                        If oAWindow.Grilleapp IsNot Nothing AndAlso oAWindow.Grilleapp.DisplayName.Contains("TDL") Then
                            'Set grille flag to true for TDL grille pattern
                            bCurrentTDLGrilleApplied = True
                        End If

                End Select

                If TDLGrillesApplied <> bCurrentTDLGrilleApplied Then Return True

        End Select

        ' Unknown names, and known names whose values match, report no sync needed.
        Return False

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Provides available logic for resolving syncs at the child level and parent level.</summary>
    ''' <param name="PropertyName">A string that represents the type of the parameter. (e.g. "X" to represent an X parameter).</param>
    ''' <returns>True/False depending on the success/failure of completion.</returns>
    ''' <remarks>In this case, the glass handles the logic to handle the grille overfeeds and curtial wall param overfeeds.</remarks>
    ''' ****************************************************************************************************
    Public Overrides Function AttemptSyncFromAssignedOnOtherChanged(ByVal PropertyName As String) As Boolean

        'First, trigger the ParametricADP implementation, as source name variable is returned by reference
        If MyBase.AttemptSyncFromAssignedOnOtherChanged(PropertyName) Then
            Return True
        End If

        Select Case PropertyName

            Case "GrilleBars"

                'Initialize the boolean to check for any changes in the components
                Dim blnDidComponentsChange As Boolean = False

                'Check if there is any change in the total components
                If Components.Count <> TDLSyncCompareComponents.Count Then
                    ' Components are compared by position against the snapshot taken at the
                    ' end of the previous call. The first call compares against an empty
                    ' snapshot, so any non-empty shape counts as changed.
                    blnDidComponentsChange = True
                Else
                    'Compare the components
                    For itr As Integer = 0 To Components.Count - 1
                        ' Later indexes are still checked after a change is found; the flag
                        ' only ever turns True.
                        If Components(itr).ComponentType <> TDLSyncCompareComponents(itr).ComponentType Then
                            blnDidComponentsChange = True
                        Else
                            'Compare the line endpoints
                            If (Not SharedLibrary.MathHelpers.PointsAreEqual(Components(itr).StartPoint, TDLSyncCompareComponents(itr).StartPoint)) _
                                            Or (Not SharedLibrary.MathHelpers.PointsAreEqual(Components(itr).EndPoint, TDLSyncCompareComponents(itr).EndPoint)) Then

                                ' Endpoints are compared with PointsAreEqual. A radius also
                                ' needs a matching center and a radius within 0.001: 12.0005
                                ' against 12.0 passes, 12.002 does not.
                                blnDidComponentsChange = True

                            ElseIf Components(itr).ComponentType = ComponentTypes.Radius Then
                                'Compare the radius center point
                                If (Not SharedLibrary.MathHelpers.PointsAreEqual(CType(Components(itr), RadiusComponent).CenterPoint, CType(TDLSyncCompareComponents(itr), RadiusComponent).CenterPoint)) _
                                                Or (Math.Abs(CType(Components(itr), RadiusComponent).Radius - CType(TDLSyncCompareComponents(itr), RadiusComponent).Radius) > 0.001) Then

                                    blnDidComponentsChange = True
                                End If
                            End If

                        End If
                    Next

                End If

                'Generate the Grille Bars from the Assigned Window
                Dim newBars As List(Of AGrilleBarParametric) = GenerateGrilleBarsFromAssigned()

                'Compare the new bar collection with the existing bar collection
                Dim blnBarsDifferent As Boolean = True

                ' When the components changed, this block is skipped and blnBarsDifferent
                ' stays True. The bars are then resynced and True is returned.
                If Not blnDidComponentsChange AndAlso
                    GrilleBars IsNot Nothing AndAlso
                    GrilleBars.Count = newBars.Count Then

                    'Check if any other properties of the grille bar have been updated
                    blnBarsDifferent = False

                    For itrBar As Integer = 0 To newBars.Count - 1
                        ' Bars are compared by position, so the same bars in a different order
                        ' can count as changed.
                        If GrilleBars(itrBar).HasBarChanged(newBars(itrBar)) Then
                            blnBarsDifferent = True
                            Exit For
                        End If
                    Next

                End If

                ' newBars is passed on so the bars are not built a second time.
                If blnBarsDifferent Or blnDidComponentsChange Then
                    'Grille bars have changed, Sync the grille and generate the tdl lites
                    SyncGrilleBarsFromAssigned(newBars)
                End If

                'Store the current components are current components for comparing the components  again when needed
                TDLSyncCompareComponents.Clear()
                ' The snapshot is refreshed on every call, whether or not anything changed. A
                ' new LineComponent or RadiusComponent is constructed from each part instead
                ' of keeping the live reference. Components of any other type are left out, so
                ' a shape holding one differs in count on the next call and is treated as
                ' changed.
                For Each cmpBuffer As IComponent In Components
                    Select Case cmpBuffer.ComponentType
                        Case ComponentTypes.Line
                            TDLSyncCompareComponents.Add(New LineComponent(CType(cmpBuffer, LineComponent)))
                        Case ComponentTypes.Radius
                            TDLSyncCompareComponents.Add(New RadiusComponent(CType(cmpBuffer, RadiusComponent)))
                    End Select
                Next

                'Return whether the grille bars have changed
                Return blnBarsDifferent

        End Select

        Return False

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Generates and sets the grille bars on the current object from the provided input.</summary>
    ''' <param name="newBars">The input to generate the grille bars from</param>
    ''' ****************************************************************************************************
    Private Sub SyncGrilleBarsFromAssigned(ByVal newBars As List(Of AGrilleBarParametric))

        ' Nothing means regenerate from the assigned window; a caller that already built the
        ' list passes it in.
        If newBars Is Nothing Then newBars = GenerateGrilleBarsFromAssigned()

        'Replace the grille bars and generate the TDL Glass Objects
        GrilleBars.Clear()
        ' Clear and AddRange keep the same list instance, so no GrilleBars change event is
        ' raised. The TDL lites are regenerated from the new bars every time.
        GrilleBars.AddRange(newBars)
        GenerateTDLLites()

        Exit Sub

    End Sub


    ''' ****************************************************************************************************
    ''' <summary>Generates the grille bars ADPs from the assigned object (window)</summary>
    ''' <returns>List of AGrilleBarParametric objects</returns>
    ''' ****************************************************************************************************
    Private Function GenerateGrilleBarsFromAssigned() As List(Of AGrilleBarParametric)

        ' Any missing link yields an empty list, which clears all bars and lites on the next
        ' sync.
        If AssignedWindow Is Nothing OrElse
                AssignedWindow.Grillepattern Is Nothing OrElse
                AssignedWindow.Grillepattern.GrilleBars Is Nothing Then

            'If Grille Pattern is absent, just return an empty list
            Return New List(Of AGrilleBarParametric)(0)
        End If

        ' Capacity is the pattern's bar count. The result holds fewer bars when one fails
        ' LoadFromGrilleBar.
        Dim lstAdpGrilleBars As New List(Of AGrilleBarParametric)(AssignedWindow.Grillepattern.GrilleBars.Count)
        'Assign grille parameters to the grille bar pArametric
        For Each dpBar As GrilleBar In AssignedWindow.Grillepattern.GrilleBars

            Dim adpGrilleBarBuffer As New GenericGrilleBarParametric
            'A temporary buffer to hold the converted ADP
            If adpGrilleBarBuffer.LoadFromGrilleBar(dpBar) Then
                'Add the converted grille bar to the output
                lstAdpGrilleBars.Add(adpGrilleBarBuffer)
            End If
        Next

        Return lstAdpGrilleBars

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Glazing specific logic for handling recalcs based on changes to properties on other ADPs assigned to this object.</summary>
    ''' <param name="RecalculationSource">The ADP that was the source of the recalculation event.</param>
    ''' <param name="LastRecalculationSource">The source of the previous recalculation event, which can (see note) be different from the source.</param>
    ''' <param name="RecalculationDirection">The direction of the Recalculation (FromParent or FromChild as Enum).</param>
    ''' <remarks>Note that in a recalculation event from a parent to a child, these two values will be identical. However,
    ''' in a sync event load and sequentially tick through the loaded EUEF DataTank, they can be different as the
    ''' source event is different from from the last ADP that requested the sync operation.</remarks>
    ''' ****************************************************************************************************
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        'Recalculates the current object as part of a recalculation operation.

        'Step 1 -- Reset the shape and dependent shape
        'Step 2 -- Update the current shape and its dependent shape as needed using standard EUEF strategy
        'Step 3 -- Invoke dependent child recalcs by triggering the Recalculate event
        'Step 4 -- Invoke any syncs by trigerring the SyncToParent event.

        'Step 1
        If RecalculationDirection = RecalculationDirections.FromChild Then
            ' Coming from a child, the glass outline is rebuilt from its DLO using the inverse
            ' of the DLO's offsets, so DLO edits drive the glass shape before the base step
            ' runs. DLO must not be Nothing here.
            Me.SimpleCopyFromExisting(DLO.GenerateOffsetShape(DLO.AssignedOffsetSettings.GenerateInverseOffsetSettings))
        End If

        'Step 2
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Step 3 -- Continue with recalculating the child shape object
        If DLO IsNot Nothing Then
            Dim OffsetSettingsForChild As OffsetSettings = DLO.AssignedOffsetSettings
            ' With TDL grilles the DLO gets no offset and matches the glass outline.
            If TDLGrillesApplied Then OffsetSettingsForChild = OffsetSettings.EmptyOffsetSettings()

            ' The DLO is always reshaped from the glass after the base step has settled the
            ' glass shape. It is then recalculated with this glass as the last source.
            DLO.SimpleCopyFromExisting(Me.GenerateOffsetShape(OffsetSettingsForChild))
            DLO.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        ' Every recalculation marks the glass for syncing to the window;
        ' IsSyncRequiredForOther("Glass") reports this flag.
        GlassRequiresSyncing = True

        'This portion is the glazing specific portion of the recalc -- generate glass, and sync to Window/Door.
        'Only absolute properties get recalced here.
        'Step 4
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        ' Recalculated is raised first. The window sync is requested only when SyncingEnabled.
        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub

    ''' ****************************************************************************************************
    ''' <summary>Container class for adding drawing layer element layers to the base drawing object.</summary>
    ''' ****************************************************************************************************
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList

        ' Base layers come first. The DLO layer is added only when there are no TDL lites, and
        ' Nothing and an empty array count alike.
        Dim outAL As New ArrayList(MyBase.DrawMeLayers(oALLayers))

        'get own layers -- only if no TDL Lites are appropriate.
        If TDLLites Is Nothing OrElse TDLLites.Length <= 0 Then
            If DLO IsNot Nothing Then
                outAL.AddRange(DLO.DrawMeLayers(oALLayers))
            End If
        End If

        Return outAL

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Defines the Glass subunit type for the generic glass class.</summary>
    ''' ****************************************************************************************************
    Public Overrides ReadOnly Property SubUnitType() As SubUnitTypes
        Get
            Return SubUnitTypes.Glass
        End Get
    End Property

    ''' ****************************************************************************************************
    ''' <summary>Overrides the ParametricADP method, to include this item's DLO, grille bars and TDL lites as child items.</summary>
    ''' <param name="SearchRecursively">True/False for searching the model recursively given the indicated ADP.</param>
    ''' <returns>An array of matching ADP elements.</returns>
    ''' <remarks>The ADP does contain sub-ADPs that are children, which the DLO is an example of.</remarks>
    ''' ****************************************************************************************************
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()

        'Get any child ADPs (simple adp)
        Dim outAdps As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        'Add the DLO which isn't included in the base class version.
        If DLO IsNot Nothing Then
            ' The order is DLO, then grille bars, then TDL lites, each followed by its own
            ' children when searching recursively.
            outAdps.Add(DLO)
            If SearchRecursively Then outAdps.AddRange(DLO.GetChildADPs(SearchRecursively))
        End If

        'Add the Grille Bars and recurse for children as needed.
        For Each BarElem As AGrilleBarParametric In GrilleBars
            outAdps.Add(BarElem)
            If SearchRecursively Then
                ' DirectCast throws InvalidCastException for a bar that is not an
                ' AEUEFParametric.
                outAdps.AddRange(DirectCast(BarElem, AEUEFParametric).GetChildADPs(SearchRecursively))
            End If
        Next

        'Add the TDL lites and recurse for children as needed.
        If TDLLites IsNot Nothing Then
            For Each TdlLite As AGlassParametric In TDLLites
                outAdps.Add(TdlLite)
                If SearchRecursively Then
                    outAdps.AddRange(TdlLite.GetChildADPs(SearchRecursively))
                End If
            Next
        End If

        'Return the output
        Return outAdps.ToArray()

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Copys selected properties from an existing glass Objects from the template to other objects with the same type.</summary>
    ''' <param name="SourceObject">ADP object to copy from</param>
    ''' <remarks>Overrides the AEUEFParametric.CopyFromExisting with the definiton of DLO</remarks>
    ''' ****************************************************************************************************
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)

        ' Only the DLO is added to the base copy; grille bars and TDL lites are not taken from
        ' the source. A source that is not a glass gets the base copy only.
        MyBase.CopyFromExisting(SourceObject)
        Dim SourceGlass As AGlassParametric = TryCast(SourceObject, AGlassParametric)

        ' The source's DLO is cloned rather than shared, and it must not be Nothing.
        If SourceGlass IsNot Nothing Then DLO = SourceGlass.DLO.Clone

    End Sub

    ''' ****************************************************************************************************
    ''' <summary>
    ''' Factory method getting the actual instance of the ADP.
    ''' </summary>
    ''' ****************************************************************************************************
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric

        ' Subclasses without their own override get a GenericGlassParametric from this
        ' factory.
        Return New GenericGlassParametric()

    End Function

    ''' ****************************************************************************************************
    ''' <summary>Overrides the ParametricADP Method to add custom serialization logic for the GlassParametric.</summary>
    ''' <remarks>The Parentship of child items is serialized here as well.</remarks>
    ''' ****************************************************************************************************
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        'First, trigger the ParametricADP implementation, as source name variable is returned by reference
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        ' Elements are written in this order: DLO, GrilleUpdateNeeded, GrilleBars,
        ' TDLGrillesApplied, TDLLites, GlassRequiresSyncing. Child serializations are written
        ' unescaped with WriteRaw, so each must already be well-formed XML.
        If DLO IsNot Nothing Then
            Writer.WriteStartElement("DLO")
            Writer.WriteRaw(DLO.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        ' Booleans are written as "True" or "False" and read back with CBool.
        Writer.WriteStartElement("GrilleUpdateNeeded")
        Writer.WriteAttributeString(SerializationAttributeValue, GrilleUpdateNeeded.ToString)
        Writer.WriteEndElement()

        ' An empty bar list writes no element, and loading then leaves GrilleBars untouched.
        ' The same holds for an empty or Nothing TDLLites.
        If GrilleBars.Count > 0 Then

            Writer.WriteStartElement("GrilleBars")
            For Each grillBar As AGrilleBarParametric In GrilleBars
                'Save the grille bars to the stream
                Writer.WriteRaw(grillBar.GetSerialization(ForStandard, ForHashCode))
            Next
            Writer.WriteEndElement()

        End If

        Writer.WriteStartElement("TDLGrillesApplied")
        Writer.WriteAttributeString(SerializationAttributeValue, TDLGrillesApplied.ToString)
        Writer.WriteEndElement()

        If TDLLites IsNot Nothing AndAlso TDLLites.Length > 0 Then

            Writer.WriteStartElement("TDLLites")
            For Each TDLLite As AGlassParametric In TDLLites
                'Save the TDL lites to the stream
                Writer.WriteRaw(TDLLite.GetSerialization(ForStandard, ForHashCode))
            Next
            Writer.WriteEndElement()

        End If

        Writer.WriteStartElement("GlassRequiresSyncing")
        Writer.WriteAttributeString(SerializationAttributeValue, GlassRequiresSyncing.ToString)
        Writer.WriteEndElement()

    End Sub

    ''' ****************************************************************************************************
    ''' <summary>Overrides the ParametricADP Method to add custom deserialization logic for the GlassParametric.</summary>
    ''' <param name="SourceNode">The XmlNode Object that is source for this serialization information.</param>
    ''' <param name="FoundStandardValue">The value that the overriding method has interpreted to identify a parameter.</param>
    ''' <remarks>The Parentship of child items is serialized here as well.</remarks>
    ''' ****************************************************************************************************
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        'The return string value to indicate the XML nodes serialized at the end of this method

        Dim ReturnString As String = ""

        ' Each call handles one node. Names not listed here go to the base class, and its
        ' result is passed back.
        Select Case SourceNode.Name

            Case "DLO"
                ' The DLO element wraps a single ADP, read from its first child, and the DLO
                ' is reparented to this glass.
                DLO = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                DLO.ParentADP = Me

            Case "GrilleUpdateNeeded"
                GrilleUpdateNeeded = CBool(FoundStandardValue)

            Case "GrilleBars"

                'Reset the grille bars
                GrilleBars.Clear()

                ' The loaded bars replace the current list in place. Each is created and then
                ' loaded from its node, and each load result is appended to the return value.
                For Each childnode As Xml.XmlNode In SourceNode.ChildNodes
                    'Get the value of the grille bar from its serialization
                    Dim bar As AGrilleBarParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(childnode, CheckPKUpdate)
                    'Append the serialized logic to a temporary variable
                    ReturnString += bar.LoadSerialization(childnode, CheckPKUpdate)
                    'Add the grillebar to the Grilles Bars list
                    GrilleBars.Add(bar)
                Next

            Case "TDLGrillesApplied"
                TDLGrillesApplied = CBool(FoundStandardValue)

            Case "TDLLites"

                'Reset the TDLLites array
                Dim lstTDLLites As New List(Of AGlassParametric)

                ' A new array replaces any existing lites, and each lite is reparented to this
                ' glass.
                For Each childNode As Xml.XmlNode In SourceNode.ChildNodes
                    'Create a new TDL Lite from the serialization
                    Dim tdlLite As AGlassParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(childNode, CheckPKUpdate)
                    tdlLite.ParentADP = Me
                    lstTDLLites.Add(tdlLite)
                Next

                'Return the TDLLites array
                TDLLites = lstTDLLites.ToArray()

            Case "GlassRequiresSyncing"
                GlassRequiresSyncing = CBool(FoundStandardValue)

            Case Else
                ReturnString += MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return ReturnString

    End Function

#End Region

End Class

''' ****************************************************************************************************
''' <summary>Handles the loading and generation of Generic series in .591 format.</summary>
''' ****************************************************************************************************
Public Class GenericGlassParametric
    Inherits AGlassParametric

    'Methods
#Region "Methods"

    ''' ****************************************************************************************************
    ''' <summary>Provides a default constructor. </summary>
    ''' <remarks>Defining this saves a lot of typing if more constructor logic is needed.</remarks>
    ''' ****************************************************************************************************
    Sub New()

    End Sub

    ''' ****************************************************************************************************
    ''' <summary>Factory method getting the actual instance of the ADP.</summary>
    ''' <remarks>Placed here since the underlying construtor name is required.</remarks>
    ''' ****************************************************************************************************
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New GenericGlassParametric()
    End Function

    ''' ****************************************************************************************************
    ''' <summary>Defines if the Glass is a valid object to update.</summary>
    ''' <returns>Returns True if the Glass returns a valid shape.</returns>
    ''' <remarks>The logic for this identifier must be updated if your glass parameters differ.</remarks>
    ''' ****************************************************************************************************
    Public Overrides Function IsValidToRecalculate() As Boolean

        'Return False if the base object is invalid
        If Not MyBase.IsValidToRecalculate() Then
            ' Both the base checks and the shape check must pass.
            Return False
        End If

        'Insert validations for the supplied dimensional data in case of GenericGlass
        If IsShapeValidToRecalculate() Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
