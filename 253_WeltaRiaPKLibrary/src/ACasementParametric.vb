'===============================================================================
' Class ACasementParametric
' 
' An ACasementParametric serves as a General Child class.
'===============================================================================
Public MustInherit Class ACasementParametric
    Inherits AEUEFParametric

#Region "Constructor(s)"
    ''' <summary>
    ''' Calls the base constructor first, so a new casement and anything derived from it starts on
    ''' the "Frame" drawing layer.
    ''' </summary>
    Public Sub New()
        MyBase.New()    'Standard constructor logic

        Me.DrawingSettings.LayerName = "Frame"
    End Sub
#End Region

#Region "Type Enumeration(s)"
    ''' <summary>
    ''' The sync methods below map NotSpecified to the "Fixed" answer, and map Left and Right to
    ''' answers of the same name.
    ''' </summary>
    Public Enum CasementOperations
        NotSpecified
        Left
        Right
    End Enum
#End Region

#Region "Property Interfaces"
    Private oOperation As CasementOperations = CasementOperations.NotSpecified
    ''' <summary>
    ''' The setter raises OnPropertyChanged only when the value really changes. Repeated syncs from
    ''' the question that assign the same value therefore trigger nothing.
    ''' </summary>
    Public Property Operation() As CasementOperations
        Get
            Return Me.oOperation
        End Get
        Set(ByVal Value As CasementOperations)
            If Me.oOperation <> Value Then
                Me.oOperation = Value
                Me.OnPropertyChanged("Operation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at the zero member of the enum. AppendCustomSerialization writes this value only when
    ''' it differs from the default of a new CasementParametric.
    ''' </summary>
    Private m_eEqualSizingType As WindowADPEqualSizingTypes = 0
    Public Property EqualSizingType() As WindowADPEqualSizingTypes
        Get
            Return m_eEqualSizingType
        End Get
        Set(ByVal Value As WindowADPEqualSizingTypes)
            If m_eEqualSizingType <> Value Then
                m_eEqualSizingType = Value
                Me.OnPropertyChanged("EqualSizingType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like EqualSizingType, this is checked by GetFixedWidth and GetFixedHeight when the
    ''' measurement uses the Proportional sizing method.
    ''' </summary>
    Private m_eProportionalSizingType As WindowADPProportionalSizingTypes = 0
    Public Property ProportionalSizingType() As WindowADPProportionalSizingTypes
        Get
            Return m_eProportionalSizingType
        End Get
        Set(ByVal Value As WindowADPProportionalSizingTypes)
            If m_eProportionalSizingType <> Value Then
                m_eProportionalSizingType = Value
                Me.OnPropertyChanged("ProportionalSizingType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The single inner part held inside the casement frame. GetGlassADP accepts it either as a
    ''' sash, whose Glass is used, or as glass directly. Recalculation code reads it without a null
    ''' check, so it must be set before recalculating.
    ''' </summary>
    Private oPortion As AAdvacnedDrawingParametric = Nothing
    Public Property Portion() As AAdvacnedDrawingParametric
        Get
            Return Me.oPortion
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            If Me.oPortion IsNot Value Then
                Me.oPortion = Value
                Me.OnPropertyChanged("Glass")
            End If
        End Set
    End Property
#End Region

#Region "Syncing"
    ''' <summary>
    ''' Adds the "Operation" binding only when this item is assigned to a window and that window has
    ''' an "Operation / Venting" question. Other assigned types, or a missing question, leave
    ''' Operation unbound.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        Dim oQuestion As Question
        Select Case Me.AssignedType
            Case ADPAssignedItemTypes.Window
                oQuestion = Me.AssignedWindow.QuestionGroups.FindQuestion("Operation / Venting")
                If oQuestion IsNot Nothing Then
                    Me.PropertyToQuestion.Add("Operation", oQuestion)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Maps the enum to an answer key: Left to "Left", Right to "Right", NotSpecified to "Fixed".
    ''' Any other value is looked up by its enum name. The answer is set as Default_Assembly only
    ''' when the lookup returns an answer.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncToAssignedQuestion(PropertyName, TargetQuestion)

        Dim oAnswer As Answer = Nothing
        Select Case PropertyName
            Case "Operation"
                Select Case Me.Operation
                    Case CasementOperations.Left
                        oAnswer = TargetQuestion.Answers.Item("Left")
                    Case CasementOperations.Right
                        oAnswer = TargetQuestion.Answers.Item("Right")
                    Case CasementOperations.NotSpecified
                        oAnswer = TargetQuestion.Answers.Item("Fixed")
                    Case Else
                        oAnswer = TargetQuestion.Answers.Item(Me.Operation.ToString)
                End Select
                If oAnswer IsNot Nothing Then
                    TargetQuestion.SetCurrentAnswerAndAnsweredBy(oAnswer, AnsweredBy.Default_Assembly)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The reverse of SyncToAssignedQuestion. A backend name of "Left" or "Right" sets that
    ''' operation, and every other name, "Fixed" included, becomes NotSpecified. With no current
    ''' answer, Operation keeps its value.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)

        Select Case PropertyName
            Case "Operation"
                If TargetQuestion.CurrentAnswer IsNot Nothing Then
                    Select Case TargetQuestion.CurrentAnswer.BackendName
                        Case "Left"
                            Me.Operation = CasementOperations.Left
                        Case "Right"
                            Me.Operation = CasementOperations.Right
                        Case Else
                            Me.Operation = CasementOperations.NotSpecified
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns True if the base asks for a sync. Otherwise it builds the backend name that
    ''' SyncToAssignedQuestion would select and compares it to the current answer. For example,
    ''' Operation Left against a current answer "Fixed" returns True. A question with no answer also
    ''' returns True.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        If MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion) = True Then
            Return True
        End If

        Select Case PropertyName
            Case "Operation"
                Dim sAnswer As String
                ' NotSpecified has to be special-cased because its enum name would not match the
                ' "Fixed" answer that SyncToAssignedQuestion writes.
                If Me.Operation = CasementOperations.NotSpecified Then
                    sAnswer = "Fixed"
                Else
                    sAnswer = Me.Operation.ToString
                End If
                If TargetQuestion.CurrentAnswer Is Nothing OrElse TargetQuestion.CurrentAnswer.BackendName <> sAnswer Then
                    Return True
                End If
        End Select
        Return False
    End Function
#End Region

    ''' <summary>
    ''' After the base creates its children, a GenericSashParametric is added only if no Portion
    ''' exists yet. A Portion that was loaded or copied in is therefore kept, and repeated calls add
    ''' nothing more.
    ''' </summary>
    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()

        If Me.Portion Is Nothing Then
            Me.Portion = New GenericSashParametric
            Me.Portion.Shape = Me.Shape
            ' The sash is inset by 1 on every side. EUEFManagerRecalculate uses these offsets to
            ' shape the sash from the frame, and their inverse to rebuild the frame from the sash.
            Me.Portion.AssignedOffsetSettings = New OffsetSettings(1, 1, 1, 1)
            Me.OnSubParametricAdded(Me, Me.Portion)
        End If
    End Sub
    ''' <summary>
    ''' Base children come first, then Portion. When SearchRecursively is set, Portion's own
    ''' descendants follow right after it.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As PKLibrary.AAdvacnedDrawingParametric()
        Dim oChildren As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        If Me.Portion IsNot Nothing Then
            oChildren.Add(Me.Portion)
            If SearchRecursively = True Then oChildren.AddRange(Me.Portion.GetChildADPs(SearchRecursively))
        End If
        Return oChildren.ToArray
    End Function

    ''' <summary>
    ''' When a recalculation rises from the child, the frame's shape is rebuilt before the base
    ''' pre-recalculation step returns. The portion's shape is grown back out using the inverse of
    ''' the portion's offsets. Portion must not be Nothing here.
    ''' </summary>
    Protected Overrides Sub EUEFManagedFromParentPreRecalculate(ByVal RecalculationSource As PKLibrary.AAdvacnedDrawingParametric, ByVal LastRecalculationSource As PKLibrary.AAdvacnedDrawingParametric, ByVal RecalculationDirection As PKLibrary.RecalculationDirections)
        MyBase.EUEFManagedFromParentPreRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If RecalculationDirection = PKLibrary.RecalculationDirections.FromChild Then
            Me.SimpleCopyFromExisting(Me.Portion.GenerateOffsetShape(Me.Portion.AssignedOffsetSettings.GenerateInverseOffsetSettings))
        End If
    End Sub

    ''' <summary>
    ''' Runs in a fixed order. If the change came from the child, the frame takes its shape from the
    ''' portion. Then the base recalculates. Then the frame's shape is pushed back down into the
    ''' portion, and the portion recalculates as FromParent with this object as its last source.
    ''' After that the swing adorner is updated, and finally the recalculated and sync notifications
    ''' are raised.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        If RecalculationDirection = RecalculationDirections.FromChild Then
            Me.SimpleCopyFromExisting(Me.Portion.GenerateOffsetShape(Me.Portion.AssignedOffsetSettings.GenerateInverseOffsetSettings))
        End If
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' The portion's shape is always regenerated from the frame, using the portion's own
        ' offsets. This keeps the two consistent no matter which direction the recalculation came
        ' from.
        Me.Portion.SimpleCopyFromExisting(Me.GenerateOffsetShape(Me.Portion.AssignedOffsetSettings))
        Me.Portion.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
        ' The adorner is created only once and is then reused. Its swing direction is rewritten on
        ' every recalculation so it follows the current Operation.
        If Me.Portion.Adorners.ContainsKey("Operation") = False Then Me.Portion.Adorners.Add("Operation", New SwingingOperationAdorner(Me.Portion))
        Select Case Me.Operation
            Case ACasementParametric.CasementOperations.Left : DirectCast(Me.Portion.Adorners("Operation"), SwingingOperationAdorner).SwingingDirection = SwingingOperationAdorner.SwingingDirections.Left
            Case ACasementParametric.CasementOperations.Right : DirectCast(Me.Portion.Adorners("Operation"), SwingingOperationAdorner).SwingingDirection = SwingingOperationAdorner.SwingingDirections.Right
            Case Else : DirectCast(Me.Portion.Adorners("Operation"), SwingingOperationAdorner).SwingingDirection = SwingingOperationAdorner.SwingingDirections.NotSpecified
        End Select
        ' Must come after the swing direction is set, so the redrawn adorner reflects the current
        ' Operation.
        Me.Portion.RecalculateAdorners()

        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' The window is asked to sync only when SyncingEnabled is set, and only after the whole
        ' recalculation, adorners included, has finished.
        If Me.SyncingEnabled = True Then Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    ''' <summary>
    ''' Handled here only for GrilleBarCells when glass with a grille bar collection exists;
    ''' otherwise the base result is returned. Any count this branch produces is also stored in
    ''' LastEqualSizingWidthCount. With no qualifying bars the count stays 1.
    ''' </summary>
    Public Overrides Function GetEqualSizingWidthCount() As Integer
        If Me.EqualSizingType = WindowADPEqualSizingTypes.GrilleBarCells Then
            Dim oGlass As AGlassParametric = Me.GetGlassADP
            If oGlass IsNot Nothing AndAlso oGlass.GrilleBars IsNot Nothing Then

                Dim iCount As Integer = 1 'Follow the logic In the Parent method--there Is always at least one cell
                'Also this assumes there Is no grille bar at the left or right edges, no effort Is made to check for this
                'Try to find vertical grille bars which are actually equal bisections of the glass
                Dim oFoundBars As New List(Of AAdvacnedDrawingParametric)
                ' Only vertical bars that fully bisect the glass can split it into columns. Other
                ' bars are ignored for the count.
                For Each oGrilleBar As AGrilleBarParametric In oGlass.GrilleBars
                    If oGrilleBar.GrilleBarType = GrilleBarTypes.Vertical AndAlso oGrilleBar.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.FullBisection Then
                        oFoundBars.Add(oGrilleBar)
                    End If
                Next
                If oFoundBars.Count <> 0 Then

                    'Sort the grille bars And check for matching cell sizes
                    Dim bNotMatching As Boolean = False
                    ' The first cell width runs from the glass start to the first bar. Every later
                    ' gap must match it within 0.001. For example, glass 0 to 32 with bars at
                    ' 10–11 and 21–22 gives widths 10, 10, 10, so the count is 3.
                    oFoundBars.Sort(AddressOf CompareStartX)
                    Dim dCellWidth As Double = oFoundBars(0).StartX - oGlass.StartX
                    For i As Integer = 0 To oFoundBars.Count - 2
                        ' Bars whose StartX lies within 0.001 of the previous bar are skipped.
                        ' Overlapping bars therefore do not count as a zero-width cell.
                        If oFoundBars(i + 1).StartX > oFoundBars(i).StartX + 0.001 Then
                            Dim dTestWidth As Double = oFoundBars(i + 1).StartX - oFoundBars(i).EndX
                            If Math.Abs(dCellWidth - dTestWidth) > 0.001 Then
                                bNotMatching = True
                                Exit For 'Odd shaped grille bar pattern, not supported
                            End If
                        End If
                    Next
                    If bNotMatching = False Then
                        ' The final cell, from the last bar's end to the glass end, must match
                        ' too. Otherwise the pattern is treated as unequal.
                        Dim dLastWidth As Double = oGlass.EndX - oFoundBars(oFoundBars.Count - 1).EndX
                        If Math.Abs(dCellWidth - dLastWidth) > 0.001 Then bNotMatching = True
                    End If
                    'If no matches are found, just pass back the last equal sizing width count
                    If bNotMatching = True Then
                        ' When the spacing is unequal, the previous stored count is returned
                        ' unchanged rather than a new count.
                        iCount = Me.LastEqualSizingWidthCount
                    Else
                        'Match found, report back last cell
                        iCount = oFoundBars.Count + 1
                    End If
                End If
                Me.LastEqualSizingWidthCount = iCount
                Return iCount
            End If
        End If
        Return MyBase.GetEqualSizingWidthCount()
    End Function
    ''' <summary>
    ''' Same as GetEqualSizingWidthCount, but along Y. It uses fully bisecting horizontal bars
    ''' sorted with CompareStartY, and stores its result in LastEqualSizingHeightCount.
    ''' </summary>
    Public Overrides Function GetEqualSizingHeightCount() As Integer
        If Me.EqualSizingType = WindowADPEqualSizingTypes.GrilleBarCells Then
            Dim oGlass As AGlassParametric = Me.GetGlassADP
            If oGlass IsNot Nothing AndAlso oGlass.GrilleBars IsNot Nothing Then

                Dim iCount As Integer = 1 'Follow the logic In the Parent method--there Is always at least one cell
                'Also this assumes there Is no grille bar at the top or bottom edges, no effort Is made to check for this
                'Try to find horizontal grille bars which are actually equal bisections of the glass
                Dim oFoundBars As New List(Of AAdvacnedDrawingParametric)
                For Each oGrilleBar As AGrilleBarParametric In oGlass.GrilleBars
                    If oGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal AndAlso oGrilleBar.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.FullBisection Then
                        oFoundBars.Add(oGrilleBar)
                    End If
                Next
                If oFoundBars.Count <> 0 Then

                    'Sort the grille bars and check for matching cell sizes
                    Dim bNotMatching As Boolean = False
                    ' For example, glass 0 to 20 with a single bar at 9.5–10.5 gives a top cell of
                    ' 9.5 and a bottom cell of 9.5, so the count is 2.
                    oFoundBars.Sort(AddressOf CompareStartY)
                    Dim dCellHeight As Double = oFoundBars(0).StartY - oGlass.StartY
                    For i As Integer = 0 To oFoundBars.Count - 2
                        If oFoundBars(i + 1).StartY > oFoundBars(i).StartY + 0.001 Then
                            Dim dTestHeight As Double = oFoundBars(i + 1).StartY - oFoundBars(i).EndY
                            If Math.Abs(dCellHeight - dTestHeight) > 0.001 Then
                                bNotMatching = True
                                Exit For 'Odd shaped grille bar pattern, not supported
                            End If
                        End If
                    Next
                    If bNotMatching = False Then
                        Dim dLastHeight As Double = oGlass.EndY - oFoundBars(oFoundBars.Count - 1).EndY
                        If Math.Abs(dCellHeight - dLastHeight) > 0.001 Then bNotMatching = True
                    End If
                    'If no matches are found, just pass back the last equal sizing count
                    If bNotMatching = True Then
                        iCount = Me.LastEqualSizingHeightCount
                    Else
                        'Match found, report back last cell
                        iCount = oFoundBars.Count + 1
                    End If
                End If
                Me.LastEqualSizingHeightCount = iCount
                Return iCount
            End If
        End If
        Return MyBase.GetEqualSizingHeightCount()
    End Function

    ''' <summary>
    ''' Returns the width that does not scale. For Proportional with PixelUnits, and for Standard
    ''' with PixelUnits, it is the window-to-glass left plus right offsets. Standard with
    ''' GrilleBarCells also adds the width of each fully bisecting vertical bar. Every other
    ''' combination falls back to the base.
    ''' </summary>
    Public Overrides Function GetFixedWidth() As Double
        Select Case Me.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width)
            Case MeasurementSizingMethods.Proportional
                Select Case Me.ProportionalSizingType
                    Case WindowADPProportionalSizingTypes.PixelUnits
                        Dim oOffsets As OffsetSettings = Me.GetWindowToGlassOffsets
                        Return oOffsets.LeftSideOffset + oOffsets.RightSideOffset
                End Select
            Case MeasurementSizingMethods.Standard
                Select Case Me.EqualSizingType
                    Case WindowADPEqualSizingTypes.PixelUnits
                        Dim oOffsets As OffsetSettings = Me.GetWindowToGlassOffsets
                        Return oOffsets.LeftSideOffset + oOffsets.RightSideOffset
                    Case WindowADPEqualSizingTypes.GrilleBarCells
                        Dim oOffsets As OffsetSettings = Me.GetWindowToGlassOffsets
                        ' For example, sash offsets of 1 and glass offsets of 2 on each side give
                        ' 6. Two qualifying bars of width 1 then make 8. The bars are summed
                        ' whether or not they are evenly spaced.
                        Dim dWidth As Double = oOffsets.LeftSideOffset + oOffsets.RightSideOffset
                        Dim oGlass As AGlassParametric = Me.GetGlassADP
                        If oGlass IsNot Nothing AndAlso oGlass.GrilleBars IsNot Nothing AndAlso oGlass.GrilleBars.Count <> 0 Then
                            Dim dGrillebarsFixedWidth As Double = 0
                            For Each oGrilleBar As AGrilleBarParametric In oGlass.GrilleBars
                                If oGrilleBar.GrilleBarType = GrilleBarTypes.Vertical AndAlso oGrilleBar.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.FullBisection Then dGrillebarsFixedWidth += oGrilleBar.Width
                            Next
                            dWidth += dGrillebarsFixedWidth
                        End If
                        Return dWidth
                End Select
        End Select
        Return MyBase.GetFixedWidth()
    End Function
    ''' <summary>
    ''' The vertical counterpart of GetFixedWidth. It uses the top plus bottom offsets and the
    ''' heights of fully bisecting horizontal bars.
    ''' </summary>
    Public Overrides Function GetFixedHeight() As Double
        Select Case Me.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height)
            Case MeasurementSizingMethods.Proportional
                Select Case Me.ProportionalSizingType
                    Case WindowADPProportionalSizingTypes.PixelUnits
                        Dim oOffsets As OffsetSettings = Me.GetWindowToGlassOffsets
                        Return oOffsets.BottomOffset + oOffsets.TopOffset
                End Select
            Case MeasurementSizingMethods.Standard
                Select Case Me.EqualSizingType
                    Case WindowADPEqualSizingTypes.PixelUnits
                        Dim oOffsets As OffsetSettings = Me.GetWindowToGlassOffsets
                        Return oOffsets.BottomOffset + oOffsets.TopOffset
                    Case WindowADPEqualSizingTypes.GrilleBarCells
                        Dim oOffsets As OffsetSettings = Me.GetWindowToGlassOffsets
                        Dim dHeight As Double = oOffsets.BottomOffset + oOffsets.TopOffset
                        Dim oGlass As AGlassParametric = Me.GetGlassADP
                        If oGlass IsNot Nothing AndAlso oGlass.GrilleBars IsNot Nothing AndAlso oGlass.GrilleBars.Count <> 0 Then
                            Dim dGrillebarsFixedHeight As Double = 0
                            For Each oGrilleBar As AGrilleBarParametric In oGlass.GrilleBars
                                If oGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal AndAlso oGrilleBar.BisectionType = AGrilleBarParametric.GrilleBarBisectionTypes.FullBisection Then dGrillebarsFixedHeight += oGrilleBar.Height
                            Next
                            dHeight += dGrillebarsFixedHeight
                        End If
                        Return dHeight
                End Select
        End Select
        Return MyBase.GetFixedHeight()
    End Function

    ''' <summary>
    ''' Combines whichever inset layers exist between the frame and the glass. Both sash and glass
    ''' offsets are summed with the OffsetSettings + operator. Either one alone is used as is, and
    ''' zeros are returned when neither exists.
    ''' </summary>
    Private Function GetWindowToGlassOffsets() As OffsetSettings
        Dim oPortionSash As ASashParametric = TryCast(Me.Portion, ASashParametric)
        Dim oGlass As AGlassParametric = Me.GetGlassADP
        Dim oOffsets As OffsetSettings
        If oPortionSash Is Nothing Then
            If oGlass Is Nothing Then
                'If both are nothing Return no offsets
                oOffsets = New OffsetSettings(0, 0, 0, 0)
            Else
                'only need the offsets intended for glass, it Is the only thing here
                oOffsets = oGlass.AssignedOffsetSettings
            End If
        Else
            If oGlass Is Nothing Then
                'only need the offsets intended for portion sash, it Is the only thing here
                oOffsets = oPortionSash.AssignedOffsetSettings
            Else
                'Both offsets needed, add them together
                oOffsets = oPortionSash.AssignedOffsetSettings + oGlass.AssignedOffsetSettings
            End If
        End If
        Return oOffsets
    End Function
    ''' <summary>
    ''' Returns Portion itself when it is glass, or the sash's Glass when it is a sash. It returns
    ''' Nothing when Portion is neither type or the sash has no glass.
    ''' </summary>
    Private Function GetGlassADP() As AGlassParametric
        Dim oPortionSash As ASashParametric = TryCast(Me.Portion, ASashParametric)
        If oPortionSash Is Nothing Then
            Return TryCast(Me.Portion, AGlassParametric)
        Else
            Return oPortionSash.Glass
        End If
    End Function

    ''' <summary>
    ''' Collects approvals in a local list, so that output receives nothing unless the whole check
    ''' passes. The extra checks apply only when the request comes up from Portion, measurement info
    ''' is available, and the method would actually change.
    ''' </summary>
    Public Overrides Function AllowChildSizingMethodChange(ByVal sourceADP As PKLibrary.AAdvacnedDrawingParametric, ByVal lastSourceADP As PKLibrary.AAdvacnedDrawingParametric, ByVal measurement As PKLibrary.ExtendedMeasurementTypes, ByVal newSizingMethod As PKLibrary.MeasurementSizingMethods, ByVal changeIfUserSpecified As Boolean, ByVal output As System.Collections.Generic.List(Of PKLibrary.AAdvacnedDrawingParametric)) As Boolean
        Dim oTheseOnes As New List(Of AAdvacnedDrawingParametric)
        If MyBase.AllowChildSizingMethodChange(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, oTheseOnes) = False Then Return False

        If lastSourceADP Is Me.Portion AndAlso Me.IsMeasurementInfoAvailable(measurement) = True AndAlso Me.GetMeasurementSizingMethod(measurement) <> newSizingMethod Then
            Dim eReason As PKLibrary.MeasurementSizingMethodReasons = Me.GetMeasurementSizingMethodReason(measurement)
            ' The reason is treated as bit flags. Locked always blocks the change, and
            ' UserSpecified blocks it unless changeIfUserSpecified is set.
            If (eReason And PKLibrary.MeasurementSizingMethodReasons.Locked) <> 0 Then Return False
            If changeIfUserSpecified = False AndAlso (eReason And PKLibrary.MeasurementSizingMethodReasons.UserSpecified) <> 0 Then Return False

            If oTheseOnes.Contains(Me) = False Then oTheseOnes.Add(Me)
            ' The request is passed up the chain with this object as the last source. A refusal
            ' from the parent cancels the whole change.
            If Me.ParentADP IsNot Nothing AndAlso Me.ParentADP.AllowChildSizingMethodChange(sourceADP, Me, measurement, newSizingMethod, changeIfUserSpecified, oTheseOnes) = False Then Return False
        End If

        output.AddRange(oTheseOnes)
        Return True
    End Function
    ''' <summary>
    ''' Asks Portion for approval only when its current method differs from the new one. Portion is
    ''' still added to the list of affected items whenever it exists, even when no change is needed.
    ''' </summary>
    Public Overrides Function AllowParentChangeMySizingMethod(ByVal sourceADP As PKLibrary.AAdvacnedDrawingParametric, ByVal lastSourceADP As PKLibrary.AAdvacnedDrawingParametric, ByVal measurement As PKLibrary.ExtendedMeasurementTypes, ByVal newSizingMethod As PKLibrary.MeasurementSizingMethods, ByVal changeIfUserSpecified As Boolean, ByVal output As System.Collections.Generic.List(Of PKLibrary.AAdvacnedDrawingParametric)) As Boolean
        Dim oTheseOnes As New List(Of AAdvacnedDrawingParametric)
        If MyBase.AllowParentChangeMySizingMethod(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, output) = False Then Return False

        If Me.Portion IsNot Nothing Then
            If Me.Portion.GetMeasurementSizingMethod(measurement) <> newSizingMethod Then
                If Me.Portion.AllowParentChangeMySizingMethod(sourceADP, Me, measurement, newSizingMethod, changeIfUserSpecified, oTheseOnes) = False Then Return False
            End If
            oTheseOnes.Add(Me.Portion)
        End If

        output.AddRange(oTheseOnes)
        Return True
    End Function

    ''' <summary>
    ''' The base items come first, then Portion's items. Portion is skipped when
    ''' DrawChildrenParametrics is off. oALLayers is handed through by reference to both calls.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oDrawMeStuff As New ArrayList(MyBase.DrawMeLayers(oALLayers))
        If Me.DrawChildrenParametrics = True Then
            If Me.Portion IsNot Nothing Then oDrawMeStuff.AddRange(Me.Portion.DrawMeLayers(oALLayers))
        End If
        Return oDrawMeStuff
    End Function

    ''' <summary>
    ''' Copies the three settings through their setters, so change notifications fire. Portion is
    ''' replaced by a clone, so the copy does not share the source's child. If the source has no
    ''' Portion, the current one is kept.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As PKLibrary.AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim oSource As ACasementParametric = TryCast(SourceObject, ACasementParametric)
        If oSource IsNot Nothing Then
            Me.Operation = oSource.Operation
            Me.EqualSizingType = oSource.EqualSizingType
            Me.ProportionalSizingType = oSource.ProportionalSizingType
            If oSource.Portion IsNot Nothing Then Me.Portion = oSource.Portion.Clone
        End If
    End Sub
    ''' <summary>
    ''' The concrete instance that cloning starts from is always a CasementParametric.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As PKLibrary.AAdvacnedDrawingParametric
        Return New CasementParametric
    End Function

    ''' <summary>
    ''' Writes only the values that differ from a new CasementParametric, with enums stored as their
    ''' integer values. Portion's full serialization is nested raw inside a "Portion" element.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Dim oDefaultChild As New CasementParametric
        If Me.Operation <> oDefaultChild.Operation Then
            Writer.WriteStartElement("Operation")
            Writer.WriteAttributeString(AAdvacnedDrawingParametric.SerializationAttributeValue, CInt(Me.Operation).ToString)
            Writer.WriteEndElement()
        End If
        If Me.EqualSizingType <> oDefaultChild.EqualSizingType Then
            Writer.WriteStartElement("EqualSizingType")
            Writer.WriteAttributeString(AAdvacnedDrawingParametric.SerializationAttributeValue, CInt(Me.EqualSizingType).ToString)
            Writer.WriteEndElement()
        End If
        If Me.ProportionalSizingType <> oDefaultChild.ProportionalSizingType Then
            Writer.WriteStartElement("ProportionalSizingType")
            Writer.WriteAttributeString(AAdvacnedDrawingParametric.SerializationAttributeValue, CInt(Me.ProportionalSizingType).ToString)
            Writer.WriteEndElement()
        End If

        If Me.Portion IsNot Nothing Then
            Writer.WriteStartElement("Portion")
            Writer.WriteRaw(Me.Portion.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
    End Sub
    ''' <summary>
    ''' An empty value leaves the property unchanged, and a non-numeric value makes Integer.Parse
    ''' throw. A loaded Portion is pointed back at this object as its parent. Unknown nodes go to
    ''' the base, and its report is appended to this one.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReport As String = ""
        Select Case SourceNode.Name
            Case "Operation"
                If FoundStandardValue.Length > 0 Then
                    Me.Operation = CType(Integer.Parse(FoundStandardValue), CasementOperations)
                End If
            Case "EqualSizingType"
                If FoundStandardValue.Length > 0 Then
                    Me.EqualSizingType = CType(Integer.Parse(FoundStandardValue), WindowADPEqualSizingTypes)
                End If
            Case "ProportionalSizingType"
                If FoundStandardValue.Length > 0 Then
                    Me.ProportionalSizingType = CType(Integer.Parse(FoundStandardValue), WindowADPProportionalSizingTypes)
                End If
            Case "Portion"
                Me.Portion = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.Portion.ParentADP = Me
            Case Else
                sReport &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sReport
    End Function

End Class
'===============================================================================
' Class CasementParametric
' 
'===============================================================================
Public Class CasementParametric
    Inherits ACasementParametric

#Region "Constructor(s)"
    Public Sub New()
        MyBase.New()    'Standard constructor logic
    End Sub
#End Region

    ''' <summary>
    ''' Both the base check and IsShapeValidToRecalculate must pass before a recalculation is
    ''' allowed.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If MyBase.IsValidToRecalculate = False Then Return False

        '---------- Validate the current Shape result
        If Me.IsShapeValidToRecalculate = True Then Return True

        Return False
    End Function

End Class

'===============================================================================
' Class AHungParametric
' 
' An AHungParametric serves as a General Child class.
'===============================================================================
Public MustInherit Class AHungParametric
    Inherits AEUEFParametric

#Region "Constructor(s)"
    ''' <summary>
    ''' Like the casement, a hung unit starts on the "Frame" drawing layer.
    ''' </summary>
    Public Sub New()
        MyBase.New()    'Standard constructor logic

        Me.DrawingSettings.LayerName = "Frame"
    End Sub
#End Region

#Region "Property Interfaces"
    ''' <summary>
    ''' The upper part, placed in the last cell of the vertical set that EUEFManagerRecalculate
    ''' builds.
    ''' </summary>
    Private oTopPortion As AAdvacnedDrawingParametric = Nothing
    Public Property TopPortion() As AAdvacnedDrawingParametric
        Get
            Return Me.oTopPortion
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            If Me.oTopPortion IsNot Value Then
                Me.oTopPortion = Value
                Me.OnPropertyChanged("TopGlass")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lower part, placed in the first cell of that vertical set.
    ''' </summary>
    Private oBottomPortion As AAdvacnedDrawingParametric = Nothing
    Public Property BottomPortion() As AAdvacnedDrawingParametric
        Get
            Return Me.oBottomPortion
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            If Me.oBottomPortion IsNot Value Then
                Me.oBottomPortion = Value
                Me.OnPropertyChanged("BottomGlass")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The bar between the two portions, in the middle cell. CreateChildADPs creates it when it is
    ''' missing.
    ''' </summary>
    Private oCheckRail As AAdvacnedDrawingParametric = Nothing
    Public Property CheckRail() As AAdvacnedDrawingParametric
        Get
            Return Me.oCheckRail
        End Get
        Set(ByVal Value As AAdvacnedDrawingParametric)
            If Me.oCheckRail IsNot Value Then
                Me.oCheckRail = Value
                Me.OnPropertyChanged("CheckRail")
            End If
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Base children come first, then TopPortion and BottomPortion in that order, each followed by
    ''' its descendants when SearchRecursively is set.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As PKLibrary.AAdvacnedDrawingParametric()
        Dim oChildren As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))
        If Me.TopPortion IsNot Nothing Then
            oChildren.Add(Me.TopPortion)
            If SearchRecursively = True Then oChildren.AddRange(Me.TopPortion.GetChildADPs(SearchRecursively))
        End If
        If Me.BottomPortion IsNot Nothing Then
            oChildren.Add(Me.BottomPortion)
            If SearchRecursively = True Then oChildren.AddRange(Me.BottomPortion.GetChildADPs(SearchRecursively))
        End If
        Return oChildren.ToArray
    End Function

    ''' <summary>
    ''' Only the check rail is created here: a general shape with HoldSize set, a height of 1, and
    ''' tagged as a "Check Rail" bar sub-unit. The portions are not created in this method.
    ''' </summary>
    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()

        If Me.CheckRail Is Nothing Then
            Me.CheckRail = New GeneralShapeParametric
            Me.CheckRail.HoldSize = True
            Me.CheckRail.Height = 1
            Me.CheckRail.SubUnitCreationAttributes.SubUnitType = SubUnitTypes.Bar
            Me.CheckRail.SubUnitCreationAttributes.SubUnitName = "Check Rail"
            Me.OnSubParametricAdded(Me, Me.CheckRail)
        End If
    End Sub

    ''' <summary>
    ''' After the base recalculates, a temporary vertical set manager copies this object's state and
    ''' lays out three cells. These are bottom portion, check rail and top portion at indices 0, 1
    ''' and 2. The manager is then recalculated as FromParent with this object as its last source.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        Dim oManager As New GenericADPSetManager
        oManager.CopyFromExisting(Me)
        oManager.Count = 3
        oManager.Orientation = AADPSetManager.CollectionOrientations.Vertical
        oManager.SetCellADP(0, Me.BottomPortion)
        oManager.SetCellADP(1, Me.CheckRail)
        oManager.SetCellADP(2, Me.TopPortion)
        oManager.Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
    End Sub

    ''' <summary>
    ''' Each child that exists is written raw, nested inside an element named after its property, so
    ''' LoadCustomSerialization can read it back from that element's first child.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Dim oDefaultChild As New CasementParametric
        If Me.TopPortion IsNot Nothing Then
            Writer.WriteStartElement("TopPortion")
            Writer.WriteRaw(Me.TopPortion.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Me.BottomPortion IsNot Nothing Then
            Writer.WriteStartElement("BottomPortion")
            Writer.WriteRaw(Me.BottomPortion.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
        If Me.CheckRail IsNot Nothing Then
            Writer.WriteStartElement("CheckRail")
            Writer.WriteRaw(Me.CheckRail.GetSerialization(ForStandard, ForHashCode))
            Writer.WriteEndElement()
        End If
    End Sub
    ''' <summary>
    ''' Each child element is rebuilt from its first child node and pointed back at this object as
    ''' its parent. Unknown nodes go to the base, and its report is appended.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim sReport As String = ""
        Select Case SourceNode.Name
            Case "TopPortion"
                Me.TopPortion = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.TopPortion.ParentADP = Me
            Case "BottomPortion"
                Me.BottomPortion = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.BottomPortion.ParentADP = Me
            Case "CheckRail"
                Me.CheckRail = AAdvacnedDrawingParametric.GetADPFromSerialization(SourceNode.FirstChild, CheckPKUpdate)
                Me.CheckRail.ParentADP = Me
            Case Else
                sReport &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return sReport
    End Function

End Class
