' Models one door slab as a rectangular drawing parametric that lives inside a door parent and an
' image overlay that can decorate such shapes. Questions on the assigned window feed the nominal
' sizes and the nominal, prefit and cut-down offsets through the sync methods. Recalculate
' subtracts the nominal-to-slab offsets to get Width and Height, recalculates the base, rebuilds
' the prefit child from this slab's shape and notifies the parent unless the call came from it.
' Every slab of a door shares drawing parameters that the first slab caches on the parent.
' ImageAdorner reshapes itself from an offset of the shape it adorns and draws only when an image
' path is set.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Parameter
Imports ZALDETIA.CommonLibrary.SymbolMath
Imports System.Drawing
Imports ZALDETIA.PKLibrary

''' <summary>
''' Slab owned by an EdsDoorAdp; its position in the parent's Slabs list decides its number, its
''' intermediate item and whether it rebuilds the shared drawing parameters.
''' </summary>
Public Class EdsSlabAdp
    Inherits AEdsAdp
    ''' <summary>
    ''' Layer name is fixed to "Slab" rather than the window name, and draw order 20 sits one above
    ''' the 19 that Recalculate gives the prefit child.
    ''' </summary>
    Public Sub New()
        SubUnitCreationAttributes.SubUnitType = SubUnitTypes.Slab
        ' Must be this type, because the CalculationSpecifications property below casts the base
        ' value with DirectCast and would throw on any other type.
        CalculationSpecifications = New EdsConfigurationItemCalculationSpecification(Me)
        DrawingSettings.UseAssignedWindowNameForLayerName = False
        DrawingSettings.LayerName = "Slab"
        DrawingSettings.RegionFillColor = Color.White
        DrawingSettings.PrimesColor = Color.Transparent
        DrawingSettings.LayerDrawOrder = 20
    End Sub

#Region "Shapes"
    Public Overrides Property Shape As ExtendedShapes
        Get
            Return MyBase.Shape
        End Get

        Set(ByVal value As ExtendedShapes)
            ' Unsupported shapes throw and leave the base shape unchanged, so only Rectangle can
            ' ever be stored.
            If IsShapeSupported(value) Then
                MyBase.Shape = value
            Else
                Throw New NotImplementedException(String.Format("Entry Door System Slab does not support the {0} shape", value))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds a new one-element array on each call, so callers can change the result without
    ''' affecting later checks.
    ''' </summary>
    Public Shared ReadOnly Property SupportedShapes As ExtendedShapes()
        Get
            Dim ArrayToReturn(0) As ExtendedShapes
            ArrayToReturn(0) = ExtendedShapes.Rectangle
            Return ArrayToReturn
        End Get
    End Property
    ''' <summary>
    ''' Uses the LINQ Contains extension on the array returned by SupportedShapes.
    ''' </summary>
    Public Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        Return SupportedShapes.Contains(SourceShape)
    End Function
#End Region

#Region "Core Properties"
    ''' <summary>
    ''' TryCast yields Nothing when the base parent is not an EdsDoorAdp, so every slab-specific
    ''' check below treats such a parent as no parent at all.
    ''' </summary>
    Public Overloads Property ParentADP As EdsDoorAdp
        Get
            Return TryCast(MyBase.ParentADP, EdsDoorAdp)
        End Get
        Set(ByVal value As EdsDoorAdp)
            MyBase.ParentADP = value
        End Set
    End Property
    ''' <summary>
    ''' Setting through the base with another specification type makes this getter throw.
    ''' </summary>
    Public Overloads Property CalculationSpecifications As EdsConfigurationItemCalculationSpecification
        Get
            Return DirectCast(MyBase.CalculationSpecifications, EdsConfigurationItemCalculationSpecification)
        End Get
        Set(ByVal value As EdsConfigurationItemCalculationSpecification)
            MyBase.CalculationSpecifications = value
        End Set
    End Property
    ''' <summary>
    ''' Created in CreateChildADPs or cloned in CopyFromExisting; Recalculate uses it without a null
    ''' check, so one of those must have run first.
    ''' </summary>
    Public Property PrefitAdp As AAdvacnedDrawingParametric
    Public Property NominalWidth As Double
    Public Property NominalHeight As Double
    ''' <summary>
    ''' One-based position in the parent's Slabs list: the third slab, at index 2, is slab 3.
    ''' Without a parent it is 0, and IndexOf returning -1 for a slab not in the list also gives 0.
    ''' </summary>
    Protected Overrides ReadOnly Property SlabNumber As Integer
        Get
            If ParentADP Is Nothing Then Return 0
            Return ParentADP.Slabs.IndexOf(Me) + 1
        End Get
    End Property
    ''' <summary>
    ''' Slab N pairs with IntermediateItems(N - 2), the item before it: slab 2 takes index 0, slab 3
    ''' index 1. Slab 1 or an unnumbered slab has none, and slab 3 also gets Nothing when fewer than
    ''' two items exist.
    ''' </summary>
    Public ReadOnly Property IntermediateItem As EdsIntermediateItem
        Get
            If ParentADP Is Nothing Then Return Nothing
            If SlabNumber < 2 Then Return Nothing
            If ParentADP.IntermediateItems.Count < (SlabNumber - 1) Then Return Nothing
            Return ParentADP.IntermediateItems(SlabNumber - 2)
        End Get
    End Property
#End Region


#Region "Clean Up Properties"
    ''' <summary>
    ''' Width is the nominal width minus the chosen offset set's WidthOffset; for example, a nominal
    ''' of 36 with an offset of 0.25 gives 35.75. Recalculate passes False for includePrefit.
    ''' </summary>
    Private Function GetSlabWidth(ByVal nominal As Double, ByVal includePrefit As Boolean) As Double
        Return (nominal - CalculationSpecifications.NominalToSlab(includePrefit).WidthOffset)
    End Function
    Private Function GetSlabHeight(ByVal nominal As Double, ByVal includePrefit As Boolean) As Double
        Return (nominal - CalculationSpecifications.NominalToSlab(includePrefit).HeightOffset)
    End Function
#End Region

#Region "Recalculate"
    ''' <summary>
    ''' Order matters: size first, then the base, then the prefit built from the finished shape,
    ''' then the parent, sync and adorners.
    ''' </summary>
    Public Overrides Sub Recalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric, RecalculationDirection As RecalculationDirections)
        If HistoryEnabled Then
            AddPkLogEntry(CreatePkLogEntry(Me.GetType.Name.ToString, RecalculationDirection.ToString, "Recalculate"))
        End If
        'using Overrides so no recursion, parent handles recursion to children
        AutoCalculateShape = False
        ' Forced on each pass, so the sync call near the end runs unless the base recalculation
        ' turns it off.
        SyncingEnabled = True
        'because slab line is now main on sync, but drawing does not pull from the top input yet, need a sync trigger, for now assuming it will work off the same key for Main Line
        SyncSettings.SyncDrawing = True

        ' Width and Height must be set before MyBase.Recalculate so the base works from the slab
        ' size rather than the nominal size.
        Width = Me.GetSlabWidth(NominalWidth, False)
        Height = Me.GetSlabHeight(NominalHeight, False)


        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Runs after the base recalculation because the prefit outline is generated from this
        ' slab's freshly calculated shape with the prefit's inverse offset settings.
        PrefitAdp.SimpleCopyFromExisting(GenerateOffsetShape(CalculationSpecifications.Prefit.GenerateInverseOffsetSettings))
        ' The prefit is recalculated with this slab as its source and the FromParent direction.
        PrefitAdp.Recalculate(Me, RecalculationSource, RecalculationDirections.FromParent)

        If ParentADP IsNot Nothing Then
            PrefitAdp.DrawingSettings.RegionFillColor = ParentADP.PrefitColor
            ' The fill override is turned on only when the parent has a non-empty PrefitColor, and
            ' DrawParametric follows the same flag, so without a color the prefit is not drawn.
            PrefitAdp.DrawingSettings.OverrideRegionFillColor = Not ParentADP.PrefitColor.IsEmpty
            PrefitAdp.DrawingSettings.LayerDrawOrder = 19
            PrefitAdp.DrawParametric = PrefitAdp.DrawingSettings.OverrideRegionFillColor
            ' The parent is told to recalculate only when this call did not come from it, which
            ' stops a parent-to-child-to-parent loop.
            If RecalculationDirection <> RecalculationDirections.FromParent Then ParentADP.Recalculate(Me, RecalculationSource, RecalculationDirections.FromChild)
        End If


        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' Adorners run last so they see the final shape; an ImageAdorner, for example, regenerates
        ' itself from an offset of the shape it adorns.
        For Each adp In ImageAdorners.Values
            adp.Recalculate()
        Next
    End Sub

#End Region

#Region "Sync"

    ''' <summary>Structure to hold sync keys for Slab line to track them globally</summary>
    Protected Structure SlabSyncKey
        ''' <summary>
        ''' These values are the dictionary keys added in ResetPropertyBindings and the labels
        ''' matched by the Select Case blocks in the sync methods, so each must stay unique.
        ''' </summary>
        Public Const NominalWidth As String = "Eds Slab Nominal Width"
        Public Const NominalHeight As String = "Eds Slab Nominal Height"
        Public Const SlabPrefitLOffset As String = "Eds Slab Prefit Left Offset"
        Public Const SlabPrefitROffset As String = "Eds Slab Prefit Right Offset"
        Public Const SlabPrefitTOffset As String = "Eds Slab Prefit Top Offset"
        Public Const SlabPrefitBOffset As String = "Eds Slab Prefit Bottom Offset"
        Public Const SlabNominalWOffset As String = "Eds Slab Nominal Width Offset"
        Public Const SlabNominalHOffset As String = "Eds Slab Nominal Height Offset"
        Public Const SlabCutdownLOffset As String = "Eds Slab Cutdown Left Offset"
        Public Const SlabCutdownROffset As String = "Eds Slab Cutdown Right Offset"
        Public Const SlabCutdownTOffset As String = "Eds Slab Cutdown Top Offset"
        Public Const SlabCutdownBOffset As String = "Eds Slab Cutdown Bottom Offset"
        ''' <summary>
        ''' Refers to the item before this slab, the one returned by IntermediateItem.
        ''' </summary>
        Public Const IntermediateItem As String = "Eds Slab Left Intermediate Item"
    End Structure

    ''' <summary>
    ''' After the base filtering, and only for slab 1, hides the question this lookup returns and
    ''' records the hide in QA script history when the configuration allows viewing it.
    ''' </summary>
    Public Overrides Sub FilterAssignedQuestions()
        MyBase.FilterAssignedQuestions()

        Dim wndToFilter = AssignedWindow
        If wndToFilter Is Nothing Then Return


        Dim Question As Question
        Dim SlabDoor As QuestionGroup
        ' Never assigned, so the history entry is written with no sub-unit number.
        Dim ptySubUnitNbrNullable As System.Nullable(Of Integer)
        If SlabNumber = 1 Then
            SlabDoor = Nothing
            Question = wndToFilter.QuestionGroups.FindQuestion(CStr(Nothing), SlabDoor)
            If Question IsNot Nothing Then
                Question.Visible = False
                If wndToFilter.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' SlabDoor was set to Nothing before the lookup, so its BackendName here
                    ' depends on FindQuestion having filled the group through that argument.
                    AddQAScriptHistory(ptySubUnitNbrNullable, SlabDoor.BackendName, Question.BackendName, String.Empty,
                                       QAHistoryActions.Hide, String.Empty, AssignedWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' ParentADP is read without a null check, so bindings must be reset only once the slab has a
    ''' door parent.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()
        ' The intermediate-item binding is added whenever the parent has any slab;
        ' IsSyncRequiredForOther later limits it to slabs that really have a preceding item.
        If ParentADP.Slabs.Count > 0 Then
            PropertyToOther.Add(SlabSyncKey.IntermediateItem, Nothing)
        End If
        ' Question bindings need a window; each key is bound only when its standard question is
        ' found, so a missing question simply leaves that value unsynced.
        If AssignedWindow IsNot Nothing Then

            Dim referenceQuestion As Question
            referenceQuestion = FindStandardQuestion(StandardQuestion.NominalWidthOffset, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabNominalWOffset, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.NominalHeightOffset, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabNominalHOffset, referenceQuestion)

            referenceQuestion = FindStandardQuestion(StandardQuestion.NominalWidth, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.NominalWidth, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.NominalHeight, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.NominalHeight, referenceQuestion)

            referenceQuestion = FindStandardQuestion(StandardQuestion.PrefitLeft, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabPrefitLOffset, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.PrefitRight, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabPrefitROffset, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.PrefitTop, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabPrefitTOffset, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.PrefitBottom, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabPrefitBOffset, referenceQuestion)

            referenceQuestion = FindStandardQuestion(StandardQuestion.CutDownLeft, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabCutdownLOffset, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.CutDownRight, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabCutdownROffset, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.CutDownTop, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabCutdownTOffset, referenceQuestion)
            referenceQuestion = FindStandardQuestion(StandardQuestion.CutDownBottom, True)
            If referenceQuestion IsNot Nothing Then PropertyToQuestion.Add(SlabSyncKey.SlabCutdownBOffset, referenceQuestion)


            ' Drawing binding whose need is decided in IsSyncRequiredForDrawing.
            PropertyToDrawing.Add("Eds Images")
        End If
    End Sub
    ''' <summary>
    ''' Slab 1 and slabs without a matching item never sync the intermediate item, which
    ''' SyncFromAssignedOther relies on because it uses IntermediateItem without a null check.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        Select Case PropertyName
            Case SlabSyncKey.IntermediateItem
                Return IntermediateItem IsNot Nothing 'left intermediate on this slab
            Case Else
                Return MyBase.IsSyncRequiredForOther(PropertyName, TargetOther)
        End Select
    End Function
    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        Select Case PropertyName
            'Reverse Sync -- Other to Parent
            Case SlabSyncKey.IntermediateItem
                IntermediateItem.SyncFromAssigned() 'left intermediate on this slab
            Case Else
                MyBase.SyncFromAssignedOther(PropertyName, TargetOther)
        End Select
    End Sub
    ''' <summary>
    ''' Copies question values into the calculation specification or nominal sizes; each case logs
    ''' the old and new value first when history is on.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)

        Select Case PropertyName
            'Reverse Sync -- Question to Parent - specific to top input question
            Case SlabSyncKey.SlabNominalWOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "NominalToStandardSlab.RightSideOffset",
                            CalculationSpecifications.NominalToStandardSlab.RightSideOffset.ToString,
                            (TargetQuestion.CurrentFloatValue / 2).ToString(), "SyncFromAssignedQuestion"))
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "NominalToStandardSlab.LeftSideOffset",
                            CalculationSpecifications.NominalToStandardSlab.LeftSideOffset.ToString,
                            (TargetQuestion.CurrentFloatValue / 2).ToString(), "SyncFromAssignedQuestion"))
                End If
                ' One overall offset question is split evenly over both sides: a value of 0.5
                ' gives 0.25 on the right and 0.25 on the left.
                CalculationSpecifications.NominalToStandardSlab.RightSideOffset = TargetQuestion.CurrentFloatValue / 2
                CalculationSpecifications.NominalToStandardSlab.LeftSideOffset = TargetQuestion.CurrentFloatValue / 2
            Case SlabSyncKey.SlabNominalHOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "NominalToStandardSlab.BottomOffset",
                            CalculationSpecifications.NominalToStandardSlab.BottomOffset.ToString,
                            (TargetQuestion.CurrentFloatValue / 2).ToString(), "SyncFromAssignedQuestion"))
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "NominalToStandardSlab.TopOffset",
                            CalculationSpecifications.NominalToStandardSlab.TopOffset.ToString,
                            (TargetQuestion.CurrentFloatValue / 2).ToString(), "SyncFromAssignedQuestion"))
                End If
                ' The height offset is split the same way, half to the bottom and half to the top.
                CalculationSpecifications.NominalToStandardSlab.BottomOffset = TargetQuestion.CurrentFloatValue / 2
                CalculationSpecifications.NominalToStandardSlab.TopOffset = TargetQuestion.CurrentFloatValue / 2

            Case SlabSyncKey.SlabPrefitLOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "Prefit.LeftSideOffset",
                            CalculationSpecifications.Prefit.LeftSideOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                ' Prefit and cut-down offsets are per side, so each question is copied one-to-one
                ' without splitting.
                CalculationSpecifications.Prefit.LeftSideOffset = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.SlabPrefitROffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "Prefit.RightSideOffset",
                            CalculationSpecifications.Prefit.RightSideOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.Prefit.RightSideOffset = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.SlabPrefitTOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "Prefit.TopOffset",
                            CalculationSpecifications.Prefit.TopOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.Prefit.TopOffset = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.SlabPrefitBOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "Prefit.BottomOffset",
                            CalculationSpecifications.Prefit.BottomOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.Prefit.BottomOffset = TargetQuestion.CurrentFloatValue

            Case SlabSyncKey.SlabCutdownLOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "CutDown.LeftSideOffset",
                            CalculationSpecifications.CutDown.LeftSideOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.CutDown.LeftSideOffset = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.SlabCutdownROffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "CutDown.RightSideOffset",
                            CalculationSpecifications.CutDown.RightSideOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.CutDown.RightSideOffset = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.SlabCutdownTOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "CutDown.TopOffset",
                            CalculationSpecifications.CutDown.TopOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.CutDown.TopOffset = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.SlabCutdownBOffset
                If HistoryEnabled Then
                    AddPkLogEntry(
                        CreatePkLogSyncEntry(
                            Me.GetType.Name.ToString, "CutDown.BottomOffset",
                            CalculationSpecifications.CutDown.BottomOffset.ToString,
                            TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                CalculationSpecifications.CutDown.BottomOffset = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.NominalWidth
                If HistoryEnabled Then
                    AddPkLogEntry(
                    CreatePkLogSyncEntry(
                        Me.GetType.Name.ToString, PropertyName, NominalWidth.ToString,
                        TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                ' The new nominal size changes Width only on the next Recalculate, through
                ' GetSlabWidth.
                NominalWidth = TargetQuestion.CurrentFloatValue
            Case SlabSyncKey.NominalHeight
                If HistoryEnabled Then
                    AddPkLogEntry(
                    CreatePkLogSyncEntry(
                        Me.GetType.Name.ToString, PropertyName, NominalHeight.ToString,
                        TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                End If
                NominalHeight = TargetQuestion.CurrentFloatValue
            Case Else 'default mapped actions based on types
                MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)
        End Select
    End Sub
    ''' <summary>
    ''' Offsets count as changed only when they differ by more than 0.001 from the question, so 0.25
    ''' against 0.2505 does not trigger a sync; the nominal offsets compare the question with the
    ''' WidthOffset and HeightOffset totals.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As WeltaRia.Question) As Boolean
        Select Case PropertyName
            Case SlabSyncKey.SlabNominalWOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.NominalToStandardSlab.WidthOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))
            Case SlabSyncKey.SlabNominalHOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.NominalToStandardSlab.HeightOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))

            Case SlabSyncKey.SlabPrefitLOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.Prefit.LeftSideOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))
            Case SlabSyncKey.SlabPrefitROffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.Prefit.RightSideOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))
            Case SlabSyncKey.SlabPrefitTOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.Prefit.TopOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))
            Case SlabSyncKey.SlabPrefitBOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.Prefit.BottomOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))

            Case SlabSyncKey.SlabCutdownLOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.CutDown.LeftSideOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))
            Case SlabSyncKey.SlabCutdownROffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.CutDown.RightSideOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))
            Case SlabSyncKey.SlabCutdownTOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.CutDown.TopOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))
            Case SlabSyncKey.SlabCutdownBOffset
                Return (Not GeneralMath.EqualWithinTolerance(CalculationSpecifications.CutDown.BottomOffset,
                                                             CDbl(TargetQuestion.CurrentFloatValue), 0.001))

            Case SlabSyncKey.NominalWidth
                ' Nominal sizes use the shared size comparison instead of the fixed tolerance.
                Return IsSyncRequiredForCallSize(NominalWidth, TargetQuestion)
            Case SlabSyncKey.NominalHeight
                Return IsSyncRequiredForCallSize(NominalHeight, TargetQuestion)
            Case Else
                Return MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion)
        End Select
    End Function
    ''' <summary>
    ''' For "Eds Images" a slab without a door parent never needs a drawing sync; with a parent the
    ''' case falls through to the base check at the end, as every other key does.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList) As Boolean
        Select Case propertyName
            Case "Eds Images"
                If ParentADP Is Nothing Then Return False
            Case Else
                Return MyBase.IsSyncRequiredForDrawing(propertyName, parameters)
        End Select
        Return MyBase.IsSyncRequiredForDrawing(propertyName, parameters)
    End Function
#End Region

#Region "External Device Essentials"
    ''' <summary>
    ''' Only the first slab of the door asks the base for parameters and stores them on the parent;
    ''' the other slabs reuse that cache, so they get an empty list until the first slab has filled
    ''' it.
    ''' </summary>
    Protected Overrides Function GetParametricParameters() As ParametricParameterList
        If ParentADP Is Nothing Then Return New ParametricParameterList
        If ParentADP.Slabs.First Is Me Then
            ParentADP.DrawingParametersCache = MyBase.GetParametricParameters()
        End If
        If ParentADP.DrawingParametersCache Is Nothing Then Return New ParametricParameterList
        Return ParentADP.DrawingParametersCache
    End Function

#End Region

#Region "Drawing Methods"

    ''' <summary>
    ''' The fill override is set before the base draws this slab's own layers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        DrawingSettings.OverrideRegionFillColor = ShouldSlabFill()
        DrawMeLayers = MyBase.DrawMeLayers(oALLayers)
        Dim adp As AAdvacnedDrawingParametric
        ' Direct children only; the prefit is always asked to draw, while other children draw only
        ' when DrawChildrenParametrics is on.
        For Each adp In GetChildADPs(False)
            If Me.DrawChildrenParametrics OrElse adp Is PrefitAdp Then
                DrawMeLayers.AddRange(adp.DrawMeLayers(oALLayers))
            End If

        Next
    End Function

#End Region

#Region " Create and Copy "
    ''' <summary>
    ''' Base children are created first; the prefit starts with this slab's shape and draw order,
    ''' and Recalculate later lowers its order to 19 when a parent exists.
    ''' </summary>
    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()
        PrefitAdp = New GeneralShapeParametric() With {.Shape = Me.Shape}

        PrefitAdp.DrawingSettings.LayerName = "Prefit"
        PrefitAdp.DrawingSettings.LayerDrawOrder = DrawingSettings.LayerDrawOrder
    End Sub


    ''' <summary>Lets the system know whether or not this ADP holds a valid set of settings that can be recalculated</summary>
    ''' <returns>True if so, False if not.  If False, Recalculate will not do anything</returns>
    Public Overrides Function IsValidToRecalculate() As Boolean
        Return (NominalWidth > 0 AndAlso NominalHeight > 0)
    End Function

    ''' <summary>
    ''' Returns a blank slab for the base cloning; CopyFromExisting then fills in its values.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New EdsSlabAdp
    End Function
    ''' <summary>
    ''' For a slab source, the prefit becomes a clone owned by this slab, or Nothing when the source
    ''' has none, and the nominal sizes are copied; other source types only get the base copy.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(SourceObject)
        Dim srcAdp As EdsSlabAdp = TryCast(SourceObject, EdsSlabAdp)
        If srcAdp IsNot Nothing Then
            PrefitAdp = Nothing
            If srcAdp.PrefitAdp IsNot Nothing Then
                PrefitAdp = srcAdp.PrefitAdp.Clone
                PrefitAdp.ParentADP = Me
            End If
            NominalWidth = srcAdp.NominalWidth
            NominalHeight = srcAdp.NominalHeight
        End If
    End Sub
    ''' <summary>
    ''' The prefit is appended after the base children, and a recursive search also adds the
    ''' prefit's own descendants.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal searchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim childAdps As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(searchRecursively))

        If PrefitAdp IsNot Nothing Then
            childAdps.Add(PrefitAdp)
            If searchRecursively Then childAdps.AddRange(PrefitAdp.GetChildADPs(searchRecursively))
        End If

        Return childAdps.ToArray()
    End Function
#End Region
End Class

''' <summary>
''' Overlay that takes its outline from an offset of the shape it adorns and draws an image there.
''' </summary>
Public Class ImageAdorner
    Inherits AADPAdorner
    ''' <summary>
    ''' Defaults are applied after MyBase.New so that AdorningADP is already set when the layer name
    ''' is built from it.
    ''' </summary>
    Public Sub New(ByVal adp As AAdvacnedDrawingParametric)
        MyBase.New(adp)
        DrawingSettings.CopyFromExisting(DefaultDrawingSettings)
    End Sub

    ''' <summary>
    ''' Builds new settings on each call; the layer name joins the adorned layer name and "Image",
    ''' so a slab's adorner lands on "Slab Image".
    ''' </summary>
    Public Function DefaultDrawingSettings() As ADPDrawingSettings
        Return New ADPDrawingSettings With {.PrimesColor = Color.Transparent,
                                                           .LayerName = String.Join(" ", AdorningADP.DrawingSettings.LayerName, "Image"),
                                                           .UseAssignedWindowNameForLayerName = False}

    End Function

    Public Overrides Sub Recalculate(RecalculationSource As AAdvacnedDrawingParametric, _
                                     LastRecalculationSource As AAdvacnedDrawingParametric, _
                                     RecalculationDirection As RecalculationDirections)
        ' The outline is rebuilt from the adorned shape with AssignedOffsetSettings before the
        ' base recalculation, so it follows any change to that shape.
        SimpleCopyFromExisting(AdorningADP.GenerateOffsetShape(AssignedOffsetSettings))
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub


    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        ' Without an image path nothing is drawn and an empty list is returned; otherwise image
        ' drawing is switched on before the base draws.
        If String.IsNullOrWhiteSpace(DrawingSettings.ImagePath) Then Return New ArrayList

        DrawingSettings.DrawImage = True
        Return MyBase.DrawMeLayers(oALLayers)
    End Function

    ''' <summary>
    ''' The clone is bound to the adorned shape passed in, not to this adorner's own.
    ''' </summary>
    Protected Overrides Function GetClonedInstance(ByVal SourceAdorningADP As AAdvacnedDrawingParametric) _
        As AAdvacnedDrawingParametric

        Return New ImageAdorner(SourceAdorningADP)
    End Function
End Class
