Option Strict Off

Imports WeltaRia

Public MustInherit Class AGlassParametric
    Inherits AEUEFParametric


#Region " Class Properties "

#Region " Daylight Opening Properties "

    ''' <summary>
    ''' Every glass starts with a DLO. It is set to a closed, unfilled shape in the constructor.
    ''' Callers may replace it, and it can then be Nothing.
    ''' </summary>
    Private oDLO As AAdvacnedDrawingParametric = New GeneralShapeParametric()

    Public Property DLO As AAdvacnedDrawingParametric
        Get
            Return oDLO
        End Get
        Set(ByVal value As AAdvacnedDrawingParametric)
            If oDLO IsNot value Then
                oDLO = value
                OnPropertyChanged("DLO")
            End If
        End Set
    End Property

#End Region

#Region " Grille Properties "

    ''' <summary>
    ''' This starts True so the first "GrilleBars" sync loads the window's bars without waiting
    ''' for "GrillesUpdated".
    ''' </summary>
    Private bGrilleUpdateNeeded As Boolean = True

    ''' <summary>
    ''' True if GrilleUpdated was called after the last recalculation.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Property GrilleUpdateNeeded As Boolean
        Get
            Return bGrilleUpdateNeeded
        End Get
        Set(ByVal value As Boolean)
            If bGrilleUpdateNeeded <> value Then
                bGrilleUpdateNeeded = value
                OnPropertyChanged("GrilleUpdateNeeded")
            End If
        End Set
    End Property

    Private oGrilleBars As List(Of AGrilleBarParametric) = New List(Of AGrilleBarParametric)

    ''' <summary>
    ''' List of grille bar parametrics which interact with this lite.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property GrilleBars As List(Of AGrilleBarParametric)
        Get
            Return oGrilleBars
        End Get
        Protected Set(ByVal value As List(Of AGrilleBarParametric))
            If oGrilleBars IsNot value Then
                oGrilleBars = value
                OnPropertyChanged("GrilleBars")
            End If
        End Set
    End Property

    Private bTDLGrillesApplied As Boolean = False

    ''' <summary>
    ''' True if the grilles attached to this glass are for TDL use, false otherwise.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TDLGrillesApplied As Boolean
        Get
            Return bTDLGrillesApplied
        End Get
        Set(ByVal value As Boolean)
            If bTDLGrillesApplied <> value Then
                bTDLGrillesApplied = value
                OnPropertyChanged("TDLGrillesApplied")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing until lites are generated or loaded. GenerateTDLLites always leaves an array
    ''' here, possibly an empty one.
    ''' </summary>
    Private oTDLLites As AGlassParametric() = Nothing

    ''' <summary>
    ''' Array of lites that define the true shape of this glass given TDL grilles.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TDLLites As AGlassParametric()
        Get
            Return oTDLLites
        End Get
        Protected Set(ByVal value As AGlassParametric())
            If oTDLLites IsNot value Then
                oTDLLites = value
                OnPropertyChanged("TDLLites")
            End If
        End Set
    End Property

    Private bGlassRequiresSyncing As Boolean = False

    ''' <summary>
    ''' Typically indicates that one or more of the properties that matter for projection onto the glass have changed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property GlassRequiresSyncing As Boolean
        Get
            Return bGlassRequiresSyncing
        End Get
        Set(ByVal value As Boolean)
            If bGlassRequiresSyncing <> value Then
                bGlassRequiresSyncing = value
                OnPropertyChanged("GlassRequiresSyncing")
            End If
        End Set
    End Property

#End Region

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'Outermost DLO (if you can call it that)
        DLO.CloseShape = True
        DLO.FillStyle = DorroTo.RenderControl.Primes.PrimeFill.None
        ' The DLO draws on its own layer, so it can be shown or hidden apart from the glass
        ' outline.
        DLO.DrawingSettings.LayerName = "Daylight Opening"

        'Just since it makes sense
        SubUnitCreationAttributes.SubUnitType = SubUnitTypes.Glass
        SubUnitCreationAttributes.SubUnitName = "Glass"

    End Sub

#End Region

#Region " Class Methods "

#Region " Grille Methods "

    ''' <summary>
    ''' Returns an array of shapes that make up the "lites" that are found when this glass is divided into 
    ''' daylight opening sections based on the grilles.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetGrilleLites() As AAdvacnedDrawingParametric()

        'Start with the entire glass
        Dim oALGeneratedLites As New List(Of AAdvacnedDrawingParametric)
        Dim oALGrillesToProcess As New List(Of AGrilleBarParametric)
        Dim oDPT As New List(Of PointD)

        ' Work starts on a clone, so cutting never alters this glass. With no grille bars, the
        ' result is that one clone. Example: two crossing full bars give 1, then 2, then 4
        ' lites.
        oALGeneratedLites.Add(Me.Clone())

        'First do full bisections if found
        For Each g As AGrilleBarParametric In Me.GrilleBars
            If g.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.FullBisection Then
                oALGrillesToProcess.Add(g)
            End If
        Next

        'Next determine partial bisections are found
        For Each g As AGrilleBarParametric In Me.GrilleBars
            If Not oALGrillesToProcess.Contains(g) AndAlso g.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.PartialBisection Then
                oALGrillesToProcess.Add(g)
            End If
        Next

        're-level any non processed grilles
        For Each g As AGrilleBarParametric In Me.GrilleBars
            If Not oALGrillesToProcess.Contains(g) Then
                oALGrillesToProcess.Add(g)
            End If
        Next

        'Split the window twice if nessicary. at first for full cut, then do partials
        For Each oFirstCutter As AGrilleBarParametric In oALGrillesToProcess
            'Set the new generated lites to nothing
            Dim oALNewGenLites As New List(Of AAdvacnedDrawingParametric)
            ' The point list is cleared once per cutter and then shared by every lite that
            ' cutter splits.
            oDPT.Clear()

            For Each oLite As AAdvacnedDrawingParametric In oALGeneratedLites
                ' Each lite is cut with a tolerance of 0.1. A result of one piece means this
                ' bar did not split this lite.
                Dim aoGeneratedLites As AAdvacnedDrawingParametric() = oLite.GetSubdividedADP(oFirstCutter, 0.1, oDPT)
                If aoGeneratedLites.Length > 1 Then
                    For Each oGLite As AAdvacnedDrawingParametric In aoGeneratedLites
                        oGLite.SortComponentsClockwise()
                        oALNewGenLites.Add(oGLite)
                    Next
                Else
                    'If this grille is a partial, cut the small corner out.
                    If oFirstCutter.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.PartialBisection Then
                        Dim oLiteCarving As AAdvacnedDrawingParametric = oLite.GetCarvedObject(oFirstCutter)

                        'Add the partial bisected complete grille, also want to handle when the line is perfectly equal to the sides of the shape.
                        If Not IsNothing(oLiteCarving) AndAlso oLiteCarving.Components.Count > 0 Then
                            oALNewGenLites.Add(oLiteCarving)
                        Else
                            oALNewGenLites.Add(oLite)
                        End If
                    Else
                        oALNewGenLites.Add(oLite)
                    End If
                End If
            Next
            ' The next cutter works on the pieces produced by this one, not on the original
            ' glass.
            oALGeneratedLites = oALNewGenLites
        Next

        Return oALGeneratedLites.ToArray()

    End Function

    ''' <summary>
    ''' Rebuilds TDLLites from the grille lites, reusing existing lites by index. When TDL
    ''' grilles are not applied, no lites are generated, every old lite is reported removed, and
    ''' TDLLites becomes an empty array, not Nothing. Always returns True.
    ''' </summary>
    Public Function GenerateTDLLites() As Boolean

        'Make new collection of lites
        Dim oGrilleLites As AAdvacnedDrawingParametric() = New AAdvacnedDrawingParametric() {}
        Dim oALTDL As New List(Of AGlassParametric)

        If Me.TDLGrillesApplied = True Then
            oGrilleLites = Me.GetGrilleLites()
        End If

        'Go through each generated lite and apply the glass properties to each lite
        For i As Integer = 0 To oGrilleLites.GetUpperBound(0)
            Dim oGrilleLite As AAdvacnedDrawingParametric = oGrilleLites(i)
            Dim oExistingGlass As GenericGlassParametric = Nothing
            ' Lites are matched purely by position. Lite i reuses the object at index i,
            ' whatever its old shape was. Option Strict Off lets this narrow to
            ' GenericGlassParametric, so an element of another AGlassParametric type fails the
            ' cast at run time.
            If Not Me.TDLLites Is Nothing AndAlso i <= Me.TDLLites.GetUpperBound(0) Then
                oExistingGlass = Me.TDLLites(i)
            End If

            If Not oExistingGlass Is Nothing Then
                'Since the component count is stable then we know that the main properties of the glass have more than likely remained the same, so simply update the glass, and recalculate it
                oExistingGlass.SimpleCopyFromExisting(oGrilleLite)
                oExistingGlass.Recalculate(Me, Me, RecalculationDirections.FromParent)
                oALTDL.Add(oExistingGlass)
            Else
                'This is a totally new glass as the components have changed, so now set the main properties of the glass and recalculate it
                oExistingGlass = New GenericGlassParametric()
                oExistingGlass.SimpleCopyFromExisting(oGrilleLite)
                oExistingGlass.Recalculate(Me, Me, RecalculationDirections.FromParent)
                oExistingGlass.ParentADP = Me
                oALTDL.Add(oExistingGlass)
                ' The offset settings are captured before the add event, because handlers of
                ' OnSubParametricAdded may change them. A change forces a second recalculation
                ' so the DLO matches.
                Dim oSOORI As OffsetSettings = oExistingGlass.DLO.AssignedOffsetSettings.Clone
                Me.OnSubParametricAdded(Me, oExistingGlass)

                'Make sure the DLO is as expected
                If oSOORI <> oExistingGlass.DLO.AssignedOffsetSettings Then
                    oExistingGlass.Recalculate(Me, Me, RecalculationDirections.FromParent)
                End If
            End If
            ' Names are 1-based ("TDL Lite #1" for index 0) and are reset on every pass, so
            ' renumbering follows the new order.
            oExistingGlass.SubUnitCreationAttributes.SubUnitName = "TDL Lite #" & (i + 1).ToString

            'Force the new name
            oExistingGlass.SyncToAssignedOther("SubUnitName", oExistingGlass.SubUnitCreationAttributes.SubUnitName)
        Next

        ' Lites beyond the new count are reported removed before the array is replaced. Reused
        ' lites keep their identity and get no add or remove event.
        If Not TDLLites Is Nothing AndAlso TDLLites.Length > oALTDL.Count Then
            For i As Integer = oALTDL.Count To TDLLites.GetUpperBound(0)
                Me.OnSubParametricRemoved(Me.TDLLites(i))
            Next
        End If

        Me.TDLLites = oALTDL.ToArray()

        Return True

    End Function

#End Region

#Region " Component Generation Methods "

    Public Function GenerateZALDETIAGlass() As Glass

        Dim oGlass As New Glass
        oGlass.StartX = StartX
        oGlass.StartY = StartY
        oGlass.Width = Width
        oGlass.Height = Height
        oGlass.GlassShape = Shape

        ' Segments are generated straight from each component in order, with no
        ' sweep-direction handling.
        For Each GC As IComponent In Components
            oGlass.GlassSegments.Add(GC.GenerateSegment())
        Next

        oGlass.DOStartX = DLO.StartX
        oGlass.DOStartY = DLO.StartY
        oGlass.DOWidth = DLO.Width
        oGlass.DOHeight = DLO.Height

        For Each GC As IComponent In DLO.Components
            oGlass.DOSegments.Add(GC.GenerateSegment())
        Next

        Return oGlass

    End Function

    ''' <summary>
    ''' Overwrites the target window glass in place with this shape and DLO. Segment lists are
    ''' cleared first, so the previous segments never survive. Always returns True.
    ''' </summary>
    Public Function UpdateZALDETIAGlass(ByVal SourceGlass As Glass) As Boolean

        Dim oGlass As Glass = GenerateZALDETIAGlass()

        SourceGlass.StartX = Me.StartX
        SourceGlass.StartY = Me.StartY
        SourceGlass.Width = Me.Width
        SourceGlass.Height = Me.Height
        SourceGlass.GlassShape = Me.Shape

        SourceGlass.GlassSegments.Clear()
        For Each GC As IComponent In Me.Components
            Dim oC As IComponent = GC
            ' A radius with a negative sweep is written as its reverse line instead of the arc
            ' itself. This applies to both the glass and the DLO segment lists.
            If GC.ComponentType = ComponentTypes.Radius AndAlso DirectCast(GC, RadiusComponent).SweepAngle < 0 Then
                oC = DirectCast(GC, RadiusComponent).GenerateReverseLine()
            End If
            SourceGlass.GlassSegments.Add(oC.GenerateSegment())
        Next

        SourceGlass.DOStartX = Me.DLO.StartX
        SourceGlass.DOStartY = Me.DLO.StartY
        SourceGlass.DOWidth = Me.DLO.Width
        SourceGlass.DOHeight = Me.DLO.Height

        SourceGlass.DOSegments.Clear()
        For Each GC As IComponent In Me.DLO.Components
            Dim oC As IComponent = GC
            If GC.ComponentType = ComponentTypes.Radius AndAlso DirectCast(GC, RadiusComponent).SweepAngle < 0 Then
                oC = DirectCast(GC, RadiusComponent).GenerateReverseLine()
            End If
            SourceGlass.DOSegments.Add(oC.GenerateSegment())
        Next

        Return True

    End Function

#End Region

#Region " Window Sync Methods "

    ''' <summary>
    ''' These names are the keys dispatched to the sync methods below, so they must match the
    ''' Select Case strings exactly. The Nothing entries carry no target object.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()
        Me.PropertyToOther.Add("Glass", Nothing)
        Me.PropertyToOther.Add("GrillesUpdated", Nothing)
        Me.PropertyToOther.Add("GrilleBars", Nothing)
    End Sub

    Protected Overrides Sub SyncToAssignedOther(ByVal PropertyName As String, ByVal TargetObject As Object)
        MyBase.SyncToAssignedOther(PropertyName, TargetObject)

        'Set new values in window
        Select Case PropertyName
            Case "Glass"
                ' Every glass in the assigned window receives this one shape, not only a
                ' matching glass.
                For Each oGlass As WeltaRia.Glass In AssignedWindow.glass
                    UpdateZALDETIAGlass(oGlass)
                Next
        End Select

    End Sub

    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetOther)

        'Grab any new values in window
        Select Case PropertyName
            ' This only marks the grilles as stale. The bars themselves are reloaded when a
            ' "GrilleBars" sync arrives.
            Case "GrillesUpdated"
                Me.GrilleUpdateNeeded = True
            Case "GrilleBars"
                ' Without a prior "GrillesUpdated", a "GrilleBars" sync changes nothing. The
                ' flag is not cleared here, so later "GrilleBars" syncs keep reloading.
                If Not Me.GrilleUpdateNeeded Then
                    Return
                End If

                'Set the TDL property correctly
                If Not Me.AssignedWindow.Grilleapp Is Nothing Then
                    ' TDL is detected only by "TDL" appearing in the display name, and
                    ' String.Contains is case-sensitive. A missing Grilleapp leaves the
                    ' current flag as it is.
                    If Me.AssignedWindow.Grilleapp.DisplayName.Contains("TDL") Then
                        Me.TDLGrillesApplied = True
                    Else
                        Me.TDLGrillesApplied = False
                    End If
                End If

                'Handle Grille Bars
                If Not Me.AssignedWindow.Grillepattern Is Nothing Then
                    ' A missing Grillepattern leaves the current bars untouched. Otherwise the
                    ' list is replaced, and window bars that fail LoadFromGrilleBar are
                    ' dropped.
                    Me.GrilleBars.Clear()
                    For Each oGB As WeltaRia.GrilleBar In Me.AssignedWindow.Grillepattern.GrilleBars
                        Dim oGBP As New GenericGrilleBarParametric()
                        If oGBP.LoadFromGrilleBar(oGB) Then
                            Me.GrilleBars.Add(oGBP)
                        End If
                    Next
                End If

                'Generate new tdl lite
                Me.GenerateTDLLites()
        End Select

    End Sub

    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean

        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then
            Return True
        End If

        Select Case PropertyName
            Case "Glass"
                Return Me.GlassRequiresSyncing
            ' Only the bar count and the TDL flag are compared. Changed bar positions with an
            ' equal count do not count as a sync being required. AssignedWindow must be set
            ' here.
            Case "GrilleBars"
                'Check the count, and then if the tdl value is correct
                Dim lWindowCount As Integer = 0
                If Not Me.AssignedWindow.Grillepattern Is Nothing Then
                    lWindowCount = Me.AssignedWindow.Grillepattern.GrilleBars.Count
                End If
                If Me.GrilleBars.Count <> lWindowCount Then
                    Return True
                End If

                'Make sure the TDL value is correct
                Dim bAppliedIsTDL As Boolean = False
                ' A missing Grilleapp counts as non-TDL here, unlike the sync itself, which
                ' leaves the flag alone.
                If Not Me.AssignedWindow.Grilleapp Is Nothing AndAlso Me.AssignedWindow.Grilleapp.DisplayName.Contains("TDL") Then
                    bAppliedIsTDL = True
                End If
                If Me.TDLGrillesApplied <> bAppliedIsTDL Then
                    Return True
                End If
        End Select

        Return False

    End Function

    Public Overrides Function AttemptSyncFromAssignedOnOtherChanged(ByVal PropertyName As String) As Boolean

        If MyBase.AttemptSyncFromAssignedOnOtherChanged(PropertyName) Then
            Return True
        End If

        Select Case PropertyName
            Case "GrilleBars"
                'If the param count is 0 and the window count is zero then ignore, otherwise if the counts are different also ignore.
                If Not Me.AssignedWindow Is Nothing AndAlso Me.GrilleBars.Count = 0 Then
                    If Me.AssignedWindow.Grillepattern Is Nothing OrElse Me.AssignedWindow.Grillepattern.GrilleBars.Count = 0 Then
                        Return False
                    End If
                End If

                'Safely sync
                Me.SyncFromAssignedOther(PropertyName, Nothing)
                Return True
        End Select

    End Function

#End Region

#Region " Recalculation Methods "


    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' The order is: shape from DLO (child case only), base recalculation, then DLO from
        ' shape. Reversing it would offset the DLO from a stale outline.
        If RecalculationDirection = RecalculationDirections.FromChild Then
            'If this call is from a child, then the path up to this point should have maintained the geometry, reshape ourselves to that geometry
            Me.SimpleCopyFromExisting(Me.DLO.GenerateOffsetShape(Me.DLO.AssignedOffsetSettings.GenerateInverseOffsetSettings()))
        End If

        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Not Me.DLO Is Nothing Then
            ' The DLO is regenerated from the current outline using its own offset settings.
            ' This glass is passed as the last source so the DLO does not recalculate its
            ' parent again.
            Me.DLO.SimpleCopyFromExisting(Me.GenerateOffsetShape(Me.DLO.AssignedOffsetSettings()))
            Me.DLO.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        ' Set on every recalculation, so the next "Glass" sync check always reports a change.
        Me.GlassRequiresSyncing = True

        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Me.SyncingEnabled Then
            Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

    End Sub

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturn As New ArrayList(MyBase.DrawMeLayers(oALLayers))
        ' The DLO outline is drawn only when there are no TDL lites. A Nothing array and an
        ' empty array are treated alike.
        If Me.TDLLites Is Nothing OrElse Me.TDLLites.Length <= 0 Then
            If Not Me.DLO Is Nothing Then
                oReturn.AddRange(Me.DLO.DrawMeLayers(oALLayers))
            End If
        End If

        ' This text layer is added on every draw that has a DLO, whatever the lite state, at
        ' the DLO start point.
        If Not Me.DLO Is Nothing Then
            Dim oLC As New DorroTo.RenderControl.Primes.LayerContainer("Test Text")
            Dim oDT As New DorroTo.RenderControl.Primes.DrawText(DLO.StartX, DLO.StartY, 1, Drawing.Color.Green, "Shape: " & Me.Shape.ToString, "Arial", 0, 0)
            oDT.ScaleSize = True
            oLC.AddPrime(oDT)
            oReturn.Add(oLC)
        End If

        Return oReturn
    End Function


#End Region

#End Region

#Region " PKBase Properties "

    Public Overrides ReadOnly Property SubUnitType As WeltaRia.SubUnitTypes
        Get
            Return SubUnitTypes.Glass
        End Get
    End Property

    ''' <summary>
    ''' The result order is base children, then the DLO and its children, then each grille bar
    ''' and its children, then each TDL lite and its children.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oALADPs As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        If Not Me.DLO Is Nothing Then
            oALADPs.Add(Me.DLO)
            If SearchRecursively Then
                oALADPs.AddRange(Me.DLO.GetChildADPs(SearchRecursively))
            End If
        End If

        'Add grilles
        Dim oGrille As AGrilleBarParametric
        For Each oGrille In Me.GrilleBars
            oALADPs.Add(oGrille)
            If SearchRecursively Then
                oALADPs.AddRange(oGrille.GetChildADPs(SearchRecursively))
            End If
        Next

        If Not Me.TDLLites Is Nothing Then
            Dim oLite As AGlassParametric
            For Each oLite In Me.TDLLites

                'Add the tdl lites
                oALADPs.Add(oLite)
                If SearchRecursively Then
                    oALADPs.AddRange(oLite.GetChildADPs(SearchRecursively))
                End If
            Next
        End If

        Return oALADPs.ToArray()

    End Function

#End Region

#Region " PKBase Methods "

    ''' <summary>
    ''' This copy is meant to make a full copy of both objects
    ''' </summary>
    ''' <param name="SourceObject"></param>
    ''' <remarks></remarks>
    Public Overloads Sub CopyFromExisting(ByVal SourceObject As AGlassParametric)
        MyBase.CopyFromExisting(SourceObject)
        ' The DLO is cloned so the copy and the source never share one DLO object. Only the
        ' DLO is handled here beyond the base copy.
        Me.DLO = SourceObject.DLO.Clone()
    End Sub

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New GenericGlassParametric()
    End Function

    ''' <summary>
    ''' The result is always a GenericGlassParametric, whatever the runtime type of this glass.
    ''' </summary>
    Public Overloads Function Clone() As GenericGlassParametric
        Dim oNewObject As New GenericGlassParametric
        oNewObject.CopyFromExisting(Me)
        Return oNewObject
    End Function

#End Region

#Region " Serialization/Deserialization "

    ''' <summary>
    ''' Serializes this element
    ''' </summary>
    ''' <param name="Writer"></param>
    ''' <param name="ForStandard">True to serialize just what's needed for the standard PK file, false to serialize just what's needed for the loaded file</param>
    ''' <param name="ForHashCode">True to serialize just what's needed for the Hashing Algorithm, false to serialize full object.</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        ' The element names written here must match the cases in LoadCustomSerialization.
        ' Booleans go out as "True" or "False", which Boolean.Parse reads back.
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        'Serialize DLO
        If Not Me.DLO Is Nothing Then
            Writer.WriteStartElement("DLO")
            Writer.WriteRaw(Me.DLO.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

        'Serialize Grille Update Needed
        Writer.WriteStartElement("GrilleUpdateNeeded")
        Writer.WriteAttributeString("Value", Me.GrilleUpdateNeeded.ToString())
        Writer.WriteEndElement()

        ' An empty bar list writes no element. On load, GrilleBars then keeps whatever list
        ' the object already holds.
        If Me.GrilleBars.Count > 0 Then
            Writer.WriteStartElement("GrilleBars")
            For Each oGB As AGrilleBarParametric In Me.GrilleBars
                'Only care about the bar pattern itself
                Writer.WriteRaw(oGB.GetSerialization(ForStandard, ForHashCode))
            Next
            Writer.WriteEndElement()
        End If

        'Serialize TDL Dual Grilles Applied
        Writer.WriteStartElement("TDLGrillesApplied")
        Writer.WriteAttributeString("Value", Me.TDLGrillesApplied.ToString())
        Writer.WriteEndElement()

        'Serialize TDL Glasses if needed
        If Not Me.TDLLites Is Nothing AndAlso Me.TDLLites.Length > 0 Then
            Writer.WriteStartElement("TDLLites")
            For Each oLite As AGlassParametric In Me.TDLLites
                Writer.WriteRaw(oLite.GetSerialization(ForStandard, ForHashCode))
            Next
            Writer.WriteEndElement()
        End If

        'Serialize GlassRequiresSyncing
        Writer.WriteStartElement("GlassRequiresSyncing")
        Writer.WriteAttributeString("Value", Me.GlassRequiresSyncing.ToString())
        Writer.WriteEndElement()

    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim lLoadSerialization As String = ""

        Select Case SourceNode.Name
            Case "DLO"
                ' Only the first child node is read as the DLO. If there is no DLO element,
                ' the GeneralShapeParametric built at construction remains.
                Me.DLO = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild(), CheckPKUpdate)
                Me.DLO.ParentADP = Me
            Case "GrilleUpdateNeeded"
                Me.GrilleUpdateNeeded = Boolean.Parse(FoundStandardValue)
            Case "GrilleBars"
                Me.GrilleBars.Clear()
                For Each oGBNode As Xml.XmlNode In SourceNode.ChildNodes()
                    ' Option Strict Off lets this narrow from the base type. A node of another
                    ' ADP type fails the cast at run time.
                    Dim oGB As AGrilleBarParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(oGBNode, CheckPKUpdate)
                    ' Each bar is built and then loaded separately, and its load result is
                    ' appended to this method's result.
                    lLoadSerialization &= DirectCast(oGB, AAdvacnedDrawingParametric).LoadSerialization(oGBNode, CheckPKUpdate)
                    Me.GrilleBars.Add(oGB)
                Next
            Case "TDLGrillesApplied"
                Me.TDLGrillesApplied = Boolean.Parse(FoundStandardValue)
            Case "TDLLites"
                Dim oLiteArray As New Generic.List(Of AGlassParametric)
                For Each oLiteNode As Xml.XmlNode In SourceNode.ChildNodes()
                    Dim oLite As AGlassParametric = AAdvacnedDrawingParametric.GetADPFromSerialization(oLiteNode, CheckPKUpdate)
                    ' Loaded lites are parented to this glass but are not announced through
                    ' OnSubParametricAdded.
                    oLite.ParentADP = Me
                    oLiteArray.Add(oLite)
                Next
                Me.TDLLites = oLiteArray.ToArray()
            Case "GlassRequiresSyncing"
                Me.GlassRequiresSyncing = Boolean.Parse(FoundStandardValue)
            Case Else
                lLoadSerialization &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return lLoadSerialization
    End Function

#End Region

End Class

Public Class GenericGlassParametric
    Inherits AGlassParametric

#Region " PKBase Methods "

    Public Overloads Function Clone() As GenericGlassParametric
        Dim oNewObject As New GenericGlassParametric
        oNewObject.CopyFromExisting(Me)
        Return oNewObject
    End Function

#End Region

#Region " Recalculation Methods "

    ''' <summary>
    ''' Both the base checks and the shape check must pass before a recalculation is allowed.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate() Then
            Return False
        End If

        If Me.IsShapeValidToRecalculate() Then
            Return True
        End If

        Return False
    End Function

#End Region

End Class

Public MustInherit Class ASashParametric
    Inherits AEUEFParametric

#Region " Class Properties "

    Private oGlass As AGlassParametric = Nothing

    Public Property Glass As AGlassParametric
        Get
            Return oGlass
        End Get
        Set(ByVal value As AGlassParametric)
            If oGlass IsNot value Then
                oGlass = value
                OnPropertyChanged("Glass")
            End If
        End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'Just since it makes sense
        SubUnitCreationAttributes.SubUnitType = SubUnitTypes.Sash
        SubUnitCreationAttributes.SubUnitName = "Sash"

    End Sub

#End Region

#Region " Class Methods "

#Region " Child ADP Methods "

    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()

        ' A glass is created only when none exists, so a glass from loading is kept. The new
        ' glass is inset by 1 on all four sides of the sash shape.
        If Glass Is Nothing Then
            Glass = New GenericGlassParametric()
            Glass.Shape = Shape
            Glass.AssignedOffsetSettings = New OffsetSettings(1, 1, 1, 1)
            OnSubParametricAdded(Me, Me.Glass)
        End If
    End Sub

#End Region

#End Region

#Region " PKBase Properties "

    ''' <summary>
    ''' The type of unit this ADP represents, also indicates that this is a sash ADP now for the child adp system
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property SubUnitType As SubUnitTypes
        Get
            Return SubUnitTypes.Sash
        End Get
    End Property

    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim oALADPs As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        oALADPs.Add(Me.Glass)
        If SearchRecursively Then
            oALADPs.AddRange(Me.Glass.GetChildADPs(SearchRecursively))
        End If
        Return oALADPs.ToArray()
    End Function

#End Region

#Region " Recalculation Methods "

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' This mirrors the glass and DLO pair. Coming from a child, the sash outline is
        ' rebuilt by applying the inverse of the glass offset, then the glass is regenerated
        ' from the sash.
        If RecalculationDirection = RecalculationDirections.FromChild Then
            'If this call is from a child, then the path up the ADP tree should have maintained the geometry,
            'reshape ourselves to that geometry
            Me.SimpleCopyFromExisting(Me.Glass.GenerateOffsetShape(Me.Glass.AssignedOffsetSettings().GenerateInverseOffsetSettings()))
        End If

        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Not Me.Glass Is Nothing Then
            Me.Glass.SimpleCopyFromExisting(Me.GenerateOffsetShape(Me.Glass.AssignedOffsetSettings()))
            ' The sash is passed as the last source so the glass does not recalculate the sash
            ' again.
            Me.Glass.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        End If

        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If Me.SyncingEnabled Then
            Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

    End Sub

#End Region

#Region " Drawing Methods "

    ''' <summary>
    ''' Draws this sash, and its glass when child parametrics are drawn.
    ''' </summary>
    ''' <param name="oALLayers">A reference to the current collection of layer containers being drawn to.  Primes should be added to objects within these containers.</param>
    ''' <returns>An new ArrayList containing all layers required to properly draw this object.</returns>
    ''' <remarks></remarks>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturn As New ArrayList(MyBase.DrawMeLayers(oALLayers))
        ' The glass is drawn only when child parametrics are drawn.
        If Me.DrawChildrenParametrics AndAlso Not Me.Glass Is Nothing Then
            oReturn.AddRange(Me.Glass.DrawMeLayers(oALLayers))
        End If

        Return oReturn
    End Function

#End Region

#Region " Serialization/Deserialization "

    ''' <summary>
    ''' Serializes this element
    ''' </summary>
    ''' <param name="Writer"></param>
    ''' <param name="ForStandard">True to serialize just what's needed for the standard PK file, false to serialize just what's needed for the loaded file</param>
    ''' <param name="ForHashCode">True to serialize just what's needed for the Hashing Algorithm, false to serialize full object.</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Dim oTester As New GenericSashParametric()

        If Not Me.Glass Is Nothing Then
            Writer.WriteStartElement("Glass")
            Writer.WriteRaw(Me.Glass.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If

    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim lLoadSerialization As String = ""

        Select Case SourceNode.Name
            Case "Glass"
                ' Only the first child node is read as the glass. Absent a "Glass" element,
                ' the existing glass, or Nothing, remains.
                Me.Glass = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild(), CheckPKUpdate)
                Me.Glass.ParentADP = Me
            Case Else
                lLoadSerialization &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return lLoadSerialization

    End Function

#End Region

End Class

Public Class GenericSashParametric
    Inherits ASashParametric

#Region " Recalculation Methods "

    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate() Then
            Return False
        End If

        If Me.IsShapeValidToRecalculate() Then
            Return True
        End If

        Return False
    End Function

#End Region

End Class
