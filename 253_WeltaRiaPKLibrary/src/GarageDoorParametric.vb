' Models a garage door as a vertical stack of section parametrics and keeps it in step with the
' questions, dimensions and adorner question group of its assigned window. ResetPropertyBindings
' maps each SyncKey string to a question, a dimension or another object. The base class then asks
' the IsSyncRequiredFor... methods whether a key differs and calls the matching SyncFrom... or
' SyncTo... method. The section count drives both the Sections list and RowCount, while
' ColumnCount stays at 1, so each grid row holds one section. Finished opening and track sizes are
' derived from Width and Height through two OffsetSettings objects and pushed out to locked
' dimensions. Image adorner data is parsed in IsSyncRequiredForOther and staged in a field that
' SyncFromAssignedOther later consumes, so those two calls must run in that order.
Option Explicit On
Option Strict On

Imports WeltaRia.CommonLibrary
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Parametric for garage doors, subclasses AGarageDoorParametric. This class coordinates the Garage Doors.
''' </summary>
Public Class GarageDoorParametric
    Inherits AGarageDoorParametric

#Region " Structures"

    ''' <summary>
    ''' Set of keys used to identify individual sync operations
    ''' </summary>
    Public Structure SyncKey

#Region " Fields"

        ' <summary>
        ' Sync key associated with <see cref="GarageDoorParametric.NumberOfSections"/>
        ' </summary>
        Public Const NumberOfSections As String = "NumberOfSections"

        ' <summary>
        ' Sync key associated with <see cref="Cells"/>
        ' </summary>
        Public Const Cells As String = "Cells"

        ' <summary>
        ' Sync key associated with <see cref="AMultiSizedParametric.RowSizingMethod"/>
        ' </summary>
        Public Const RowSizingMethod As String = "RowSizingMethod"

        ' <summary>
        ' Sync key associated with <see cref="AMultiSizedParametric.ColumnSizingMethod"/>
        ' </summary>
        Public Const ColumnSizingMethod As String = "ColumnSizingMethod"

        ' <summary>
        ' Sync key used to sync the adorners of the section panels
        ' </summary>
        Public Const SyncPanelAdorners As String = "SyncPanelAdorners"

        ' <summary>
        ' Sync key associated with the side offsets of <see cref="GarageDoorParametric.FinishedOpeningOffsets"/>
        ' </summary>
        Public Const FinishedSideOffset As String = "FinishedSideOffset"

        ' <summary>
        ' Sync key associated with the top offset of <see cref="GarageDoorParametric.FinishedOpeningOffsets"/>
        ' </summary>
        Public Const FinishedTopOffset As String = "FinishedTopOffset"

        ' <summary>
        ' Sync key associated with the side offsets of <see cref="GarageDoorParametric.TrackOffsets"/>
        ' </summary>
        Public Const TrackSideOffset As String = "TrackSideOffset"

        ' <summary>
        ' Sync key associated with the top offset of <see cref="GarageDoorParametric.TrackOffsets"/>
        ' </summary>
        Public Const TrackTopOffset As String = "TrackTopOffset"

        ' <summary>
        ' Sync key associated with <see cref="GarageDoorParametric.FinishedOpeningWidth"/>
        ' </summary>
        Public Const FinishedWidth As String = "FinishedWidth"

        ' <summary>
        ' Sync key associated with <see cref="GarageDoorParametric.FinishedOpeningHeight"/>
        ' </summary>
        Public Const FinishedHeight As String = "FinishedHeight"

        ' <summary>
        ' Sync key associated with <see cref="GarageDoorParametric.TrackWidth"/>
        ' </summary>
        Public Const TrackWidth As String = "TrackWidth"

        ' <summary>
        ' Sync key associated with <see cref="GarageDoorParametric.TrackHeight"/>
        ' </summary>
        Public Const TrackHeight As String = "TrackHeight"

        ' <summary>
        ' Sync key associated with <see cref="GarageDoorParametric.AdornerInfo"/>
        ' </summary>
        Public Const ImageAdorners As String = "ImageAdorners"

#End Region

    End Structure

#End Region

#Region "Private"

#Region " Private Fields"

    ''' <summary>
    ''' Ordered sections, one per grid row, where index i matches row i of Cells. It stays Nothing
    ''' until a positive count is set or the list is loaded from serialization.
    ''' </summary>
    Private _sections As List(Of GarageDoorSectionParametric) = Nothing
    ''' <summary>
    ''' Backing count, which the setter clamps to zero or more. LoadCustomSerialization writes it
    ''' directly from RowCount.
    ''' </summary>
    Private _numberOfSections As Integer = 0
    ''' <summary>
    ''' Holds the result of the last adorner comparison in IsSyncRequiredForOther. It is reused as
    ''' the answer for the SyncPanelAdorners key, so panels resync only when the adorner list
    ''' changed.
    ''' </summary>
    Private _syncPanelAdornersNeeded As Boolean = False
    ''' <summary>
    ''' Created lazily by the FinishedOpeningOffsets getter, so the derived sizes never read
    ''' Nothing.
    ''' </summary>
    Private _finishedOpeningOffsets As OffsetSettings
    ''' <summary>
    ''' Created lazily by the TrackOffsets getter, for the same reason as the finished offsets.
    ''' </summary>
    Private _trackOffsets As OffsetSettings
    ''' <summary>
    ''' Current adorner descriptions, exposed read-only through AdornerInfo. The whole list is
    ''' replaced from _adornerSync when the ImageAdorners key syncs.
    ''' </summary>
    Private _adornerInfo As New List(Of GarageDoorImageAdornerInfo)
    ''' <summary>
    ''' Pairs a sync key with the standard question that goes with its custom text question. It is
    ''' rebuilt on every binding reset, and the stored value can be Nothing when the window has no
    ''' standard question.
    ''' </summary>
    Private _standardQuestionForCustom As Dictionary(Of String, Question)

    ''' <summary>
    ''' Staging list built while checking whether the adorners changed. SyncFromAssignedOther copies
    ''' it into _adornerInfo and then drops the reference.
    ''' </summary>
    Private _adornerSync As List(Of GarageDoorImageAdornerInfo)

#End Region

#Region " Private Properties"


#End Region

#Region " Private Methods"

#End Region

#End Region 'end Private

#Region " Public Properties"

    ''' <summary>
    ''' Collection of sections. Each section contains a panel list.
    ''' </summary>
    Public Property Sections As List(Of GarageDoorSectionParametric)
        Get
            Return _sections
        End Get
        Set(value As List(Of GarageDoorSectionParametric))
            ' Setting the list raises change notification but leaves _numberOfSections and
            ' RowCount alone. CopyFromExisting follows its assignment with a NumberOfSections
            ' assignment.
            _sections = value
            OnPropertyChanged("Sections")
        End Set
    End Property

    ''' <summary>
    ''' Number of sections in this door
    ''' </summary>
    Public Property NumberOfSections As Integer
        Get
            Return Me._numberOfSections
        End Get
        Set(value As Integer)

            ' Negative requests are treated as zero, so -2 removes every section exactly as 0
            ' does.
            value = Math.Max(0, value)

            ' Going from no sections to some builds a fresh list instead of extending the old one.
            ' Each new section is added to the list before SetSubUnitAttributes(i) gives it its
            ' index. OnSubParametricAdded then makes it pull its answers from its window.
            If value > 0 AndAlso Me._numberOfSections <= 0 Then
                Me.Sections = New List(Of GarageDoorSectionParametric)

                For i As Integer = 0 To Convert.ToInt32(value - 1)
                    Dim adp As New GarageDoorSectionParametric
                    Me.Sections.Add(adp)
                    adp.SetSubUnitAttributes(i)
                    OnSubParametricAdded(Me, adp)
                Next

            ElseIf value <> Me._numberOfSections Then
                ' Growing keeps the existing sections and appends new ones at the end. For
                ' example, going from 3 to 5 adds sections with indexes 3 and 4.
                If Me.Sections.Count < value Then
                    For i As Integer = Me.Sections.Count To Convert.ToInt32(value - 1)
                        Dim adp As New GarageDoorSectionParametric
                        Me.Sections.Add(adp)
                        adp.SetSubUnitAttributes(i)
                        OnSubParametricAdded(Me, adp)
                    Next
                ElseIf Me.Sections.Count > value Then
                    ' Shrinking removes whatever sits at index value until the count matches, so
                    ' the highest sections go and the lower ones keep their identity. Going from 5
                    ' to 2 removes the item at index 2 three times, and each removal is announced
                    ' through OnSubParametricRemoved.
                    Dim i As Integer = value
                    While Me.Sections.Count <> value
                        Dim adp As GarageDoorSectionParametric = Me.Sections.Item(i)
                        Me.Sections.Remove(adp)
                        OnSubParametricRemoved(adp)
                    End While
                End If
            End If

            ' The count is stored only after the list has been adjusted. RowCount then follows it
            ' so the cell grid has one row per section, which the Cells sync indexes by row.
            Me._numberOfSections = value
            OnPropertyChanged("NumberOfSections")
            Me.RowCount = Convert.ToInt32(Me.NumberOfSections)
        End Set
    End Property

    ''' <summary>
    ''' Type of this parametric
    ''' </summary>
    Public Overrides ReadOnly Property Type As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.GarageDoor
        End Get
    End Property

    ''' <summary>
    ''' Finished opening offsets
    ''' </summary>
    ''' <value>An OffsetSettings instance</value>
    ''' <returns>An OffsetSettings instance</returns>
    Public Property FinishedOpeningOffsets As OffsetSettings
        Get
            ' Because of the lazy creation, reading the property never yields Nothing, even after
            ' the setter was given Nothing.
            If _finishedOpeningOffsets Is Nothing Then
                _finishedOpeningOffsets = New OffsetSettings
            End If
            Return _finishedOpeningOffsets
        End Get
        Set(value As OffsetSettings)
            _finishedOpeningOffsets = value
        End Set
    End Property

    ''' <summary>
    ''' Track offsets
    ''' </summary>
    ''' <value>An OffsetSettings instance</value>
    ''' <returns>An OffsetSettings instance</returns>
    Public Property TrackOffsets As OffsetSettings
        Get
            ' Same lazy creation as FinishedOpeningOffsets, so TrackWidth and TrackHeight always
            ' have an offsets object to read.
            If _trackOffsets Is Nothing Then
                _trackOffsets = New OffsetSettings
            End If
            Return _trackOffsets
        End Get
        Set(value As OffsetSettings)
            _trackOffsets = value
        End Set
    End Property

    ''' <summary>
    ''' Finished opening width derived from the Width
    ''' </summary>
    Public ReadOnly Property FinishedOpeningWidth As Double
        Get
            ' Subtracts the offset from the door width. For example, Width 120 with a WidthOffset
            ' of 6 gives 114. There is no negative check here, unlike TrackWidth.
            Return Me.Width - Me.FinishedOpeningOffsets.WidthOffset
        End Get
    End Property

    ''' <summary>
    ''' Finished opening height derived from the Height
    ''' </summary>
    Public ReadOnly Property FinishedOpeningHeight As Double
        Get
            ' Same subtraction for the height. Height 84 with a HeightOffset of 3 gives 81.
            Return Me.Height - Me.FinishedOpeningOffsets.HeightOffset
        End Get
    End Property

    ''' <summary>
    ''' Track Width derived from the Width. Returns -1 if Width is negative
    ''' </summary>
    Public ReadOnly Property TrackWidth As Double
        Get
            ' A negative width returns -1.0 instead of adding the offset. Otherwise the track
            ' width grows by the offset, so 120 plus 8 gives 128.
            If (Me.Width < 0) Then Return -1.0
            Return Me.Width + Me.TrackOffsets.WidthOffset
        End Get
    End Property

    ''' <summary>
    ''' Track height derived from the Height. Returns -1 if Height is negative
    ''' </summary>
    Public ReadOnly Property TrackHeight As Double
        Get
            ' Same rule for the height. Height 84 with a HeightOffset of 10 gives 94, and Height
            ' -5 gives -1.0.
            If (Me.Height < 0) Then Return -1.0
            Return Me.Height + Me.TrackOffsets.HeightOffset
        End Get
    End Property


    ''' <summary>
    ''' Exposes the adorner list as IReadOnlyList, so callers cannot edit it. It changes only when
    ''' the ImageAdorners key syncs.
    ''' </summary>
    Public ReadOnly Property AdornerInfo As IReadOnlyList(Of GarageDoorImageAdornerInfo)
        Get
            Return _adornerInfo
        End Get
    End Property

#End Region 'end Public Properties

#Region " Public Methods"

#End Region 'end Public Methods

#Region " Protected Methods"

    ''' <summary>
    ''' Rebuilds the key-to-target maps. Whenever a window is assigned, the "Garage Door Questions"
    ''' group and its "Custom Number of Sections" text question are required, and their absence
    ''' throws NotImplementedException. Every other question and dimension is optional, but one that
    ''' is present with the wrong QuestionType throws InvalidOperationException.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        ' A new dictionary on each reset keeps the Add below from meeting a key left over from an
        ' earlier binding.
        _standardQuestionForCustom = New Dictionary(Of String, Question)

        ' Without a window, no question or dimension keys are registered. The four other keys at
        ' the end of the method are still added.
        If Me.AssignedWindow IsNot Nothing Then
            Dim question As Question
            Dim questionGroup As QuestionGroup = Me.AssignedWindow.QuestionGroups.Item("Garage Door Questions")
            If questionGroup Is Nothing Then
                Throw New NotImplementedException(String.Format(MessageQuestionRequiredFormat, _
                                                                "Garage Door Questions", _
                                                                "question group", _
                                                                "GarageDoorQuestionGroupName"))
            End If

            question = questionGroup.Questions("Custom Number of Sections")
            If question Is Nothing Then
                Throw New NotImplementedException(String.Format(MessageQuestionRequiredFormat, _
                                                                "Custom Number of Sections", _
                                                                "question to define the number of sections", _
                                                                "GarageDoorCustomNumberOfSectionsQuestionName"))
            End If
            If question.QuestionType <> QuestionTypes.Text Then _
                Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat, _
                                                                  "Custom Number of Sections", _
                                                                  QuestionTypes.Text))

            ' The custom text question is the synced target for the section count. The standard
            ' question that follows is looked up only to be paired with it.
            PropertyToQuestion.Add(SyncKey.NumberOfSections, question)
            question = questionGroup.Questions("Number of Sections")
            If question IsNot Nothing AndAlso question.QuestionType <> QuestionTypes.Standard Then
                Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                  "Number of Sections",
                                                                  QuestionTypes.Standard))
            End If
            ' This entry is added even when the standard question is Nothing. As a result, the
            ' later lookups by SyncKey.NumberOfSections always find the key whenever the custom
            ' question was bound, and in that case the helpers receive Nothing.
            _standardQuestionForCustom.Add(SyncKey.NumberOfSections, question)

            ' Each of the four offset questions is bound only when present, and it must be a text
            ' question.
            question = questionGroup.Questions(GarageDoorFinishedSideOffsetQuestionName)
            If question IsNot Nothing Then
                If question.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorFinishedSideOffsetQuestionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToQuestion.Add(SyncKey.FinishedSideOffset, question)
            End If

            question = questionGroup.Questions(GarageDoorFinishedTopOffsetQuestionName)
            If question IsNot Nothing Then
                If question.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorFinishedTopOffsetQuestionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToQuestion.Add(SyncKey.FinishedTopOffset, question)
            End If

            question = questionGroup.Questions(GarageDoorTrackSideOffsetQuestionName)
            If question IsNot Nothing Then
                If question.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorTrackSideOffsetQuestionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToQuestion.Add(SyncKey.TrackSideOffset, question)
            End If

            question = questionGroup.Questions(GarageDoorTrackTopOffsetQuestionName)
            If question IsNot Nothing Then
                If question.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorTrackTopOffsetQuestionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToQuestion.Add(SyncKey.TrackTopOffset, question)
            End If

            ' The adorner group is registered only when it exists and has at least one question.
            ' Otherwise the ImageAdorners key is never synced.
            questionGroup = Me.AssignedWindow.QuestionGroups.Item("")
            If questionGroup IsNot Nothing AndAlso questionGroup.Questions.Count > 0 Then
                PropertyToOther.Add(SyncKey.ImageAdorners, questionGroup)
            End If

            Dim dimension As Dimension
            ' The finished and track dimensions are each bound only when present. This class only
            ' writes computed values to them and never reads them back.
            dimension = Me.AssignedWindow.Dimensions(GarageDoorFinishedGarageDoorWidthDimensionName)
            If dimension IsNot Nothing Then
                If dimension.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorFinishedGarageDoorWidthDimensionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToDimension.Add(SyncKey.FinishedWidth, dimension)
            End If

            dimension = Me.AssignedWindow.Dimensions(GarageDoorFinishedGarageDoorHeightDimensionName)
            If dimension IsNot Nothing Then
                If dimension.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorFinishedGarageDoorHeightDimensionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToDimension.Add(SyncKey.FinishedHeight, dimension)
            End If

            dimension = Me.AssignedWindow.Dimensions(GarageDoorTrackWidthDimensionName)
            If dimension IsNot Nothing Then
                If dimension.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorTrackWidthDimensionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToDimension.Add(SyncKey.TrackWidth, dimension)
            End If

            dimension = Me.AssignedWindow.Dimensions(GarageDoorTrackHeightDimensionName)
            If dimension IsNot Nothing Then
                If dimension.QuestionType <> QuestionTypes.Text Then
                    Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat,
                                                                      GarageDoorTrackHeightDimensionName,
                                                                      QuestionTypes.Text))
                End If
                PropertyToDimension.Add(SyncKey.TrackHeight, dimension)
            End If
        End If

        ' These keys are registered whether or not a window is assigned. Cells and
        ' SyncPanelAdorners carry no target object because their sync reads its state from the
        ' sections.
        PropertyToOther.Add(SyncKey.Cells, Nothing)
        ' The row and column sizing keys both point at the same SizingMethod value.
        PropertyToOther.Add(SyncKey.RowSizingMethod, Me.SizingMethod)
        PropertyToOther.Add(SyncKey.ColumnSizingMethod, Me.SizingMethod)
        PropertyToOther.Add(SyncKey.SyncPanelAdorners, Nothing)
    End Sub

    ''' <summary>
    ''' Pushes NumberOfSections out to the window's questions. Other keys get only the base
    ''' handling.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedQuestion(PropertyName As String, TargetQuestion As Question)
        MyBase.SyncToAssignedQuestion(PropertyName, TargetQuestion)
        Select Case PropertyName

            Case SyncKey.NumberOfSections
                ' The log entry records the question's current value as the old value and the
                ' property as the new value, before anything is written.
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, _
                                                PropertyName, _
                                                TargetQuestion.CurrentFloatValue.ToString(), _
                                                Me.NumberOfSections.ToString(), _
                                                "SyncToAssignedQuestion"))
                End If

                ' Both the standard question and the custom text question go to the shared helper,
                ' which decides how the count is answered. 0.001F is passed through as the
                ' helper's last argument.
                AAdvacnedDrawingParametric.SetValueForStandardOrCustom(Me.NumberOfSections,
                                                                       _standardQuestionForCustom(SyncKey.NumberOfSections),
                                                                       TargetQuestion,
                                                                       0.001F)
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Pulls values from questions into the door. Only NumberOfSections and the four offset keys
    ''' are handled here; other keys get only the base call.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As ParadigmPlus.Question)
        MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)

        Select Case PropertyName
            Case SyncKey.NumberOfSections
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name.ToString, _
                                                PropertyName, _
                                                Me.NumberOfSections.ToString, _
                                                TargetQuestion.CurrentFloatValue.ToString(), _
                                                "SyncFromAssignedQuestion"))
                End If
                ' Assigning through the property rebuilds or trims Sections and resets RowCount,
                ' not just the stored number.
                Me.NumberOfSections = AAdvacnedDrawingParametric.GetValueFromStandardOrCustomInt(_standardQuestionForCustom(SyncKey.NumberOfSections),
                                                                                                 TargetQuestion)
            Case SyncKey.FinishedSideOffset
                If Me.HistoryEnabled Then
                    ' Each side is logged separately, and only when it differs from the answer.
                    ' One question can therefore produce zero, one or two log entries.
                    If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningOffsets.LeftSideOffset, TargetQuestion) Then
                        AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                           PropertyName, _
                                                           String.Format("(Left) {0}", Me.FinishedOpeningOffsets.LeftSideOffset.ToString()), _
                                                           TargetQuestion.CurrentFloatValue.ToString(), _
                                                           "SyncFromAssignedQuestion"))
                    End If
                    If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningOffsets.RightSideOffset, TargetQuestion) Then
                        AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                           PropertyName, _
                                                           String.Format("(Right) {0}", Me.FinishedOpeningOffsets.RightSideOffset.ToString()), _
                                                           TargetQuestion.CurrentFloatValue.ToString(), _
                                                           "SyncFromAssignedQuestion"))
                    End If
                End If
                ' we assume that sides are valued the same
                Me.FinishedOpeningOffsets.LeftSideOffset = TargetQuestion.CurrentFloatValue
                ' One side-offset question drives both sides: left takes the answer and right
                ' copies left. So sides that other code set to 2 and 3 both end up with the
                ' answered value.
                Me.FinishedOpeningOffsets.RightSideOffset = Me.FinishedOpeningOffsets.LeftSideOffset


            Case SyncKey.FinishedTopOffset
                If Me.HistoryEnabled Then
                    If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningOffsets.TopOffset, TargetQuestion) Then
                        AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                           PropertyName, _
                                                           Me.FinishedOpeningOffsets.TopOffset.ToString, _
                                                           TargetQuestion.CurrentFloatValue.ToString(), _
                                                           "SyncFromAssignedQuestion"))
                    End If
                End If
                Me.FinishedOpeningOffsets.TopOffset = TargetQuestion.CurrentFloatValue

            Case SyncKey.TrackSideOffset
                If Me.HistoryEnabled Then
                    If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.TrackOffsets.LeftSideOffset, TargetQuestion) Then
                        AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                           PropertyName, _
                                                           String.Format("(Left) {0}", Me.TrackOffsets.LeftSideOffset.ToString()), _
                                                           TargetQuestion.CurrentFloatValue.ToString(), _
                                                           "SyncFromAssignedQuestion"))
                    End If
                    If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.TrackOffsets.RightSideOffset, TargetQuestion) Then
                        AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                           PropertyName, _
                                                           String.Format("(Right) {0}", Me.TrackOffsets.RightSideOffset.ToString()), _
                                                           TargetQuestion.CurrentFloatValue.ToString(), _
                                                           "SyncFromAssignedQuestion"))
                    End If
                End If
                ' we assume that sides are valued the same
                Me.TrackOffsets.LeftSideOffset = TargetQuestion.CurrentFloatValue
                ' The same single-question rule applies to the two track sides.
                Me.TrackOffsets.RightSideOffset = Me.TrackOffsets.LeftSideOffset

            Case SyncKey.TrackTopOffset
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                       PropertyName, _
                                                       Me.TrackOffsets.TopOffset.ToString, _
                                                       TargetQuestion.CurrentFloatValue.ToString(), _
                                                       "SyncFromAssignedQuestion"))
                End If
                Me.TrackOffsets.TopOffset = TargetQuestion.CurrentFloatValue

            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Decides, per key, whether SyncFromAssignedQuestion has any work to do. A True result from
    ''' the base returns at once.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForQuestion(PropertyName As String, TargetQuestion As Question) As Boolean
        If MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion) Then Return True

        Select Case PropertyName
            Case SyncKey.NumberOfSections
                Dim value As Integer = AAdvacnedDrawingParametric.GetValueFromStandardOrCustomInt(_standardQuestionForCustom(SyncKey.NumberOfSections),
                                                                                                 TargetQuestion)
                ' Clamps negatives the same way the setter does. An answer of -3 with zero
                ' sections therefore reports no change, rather than asking for a sync that would
                ' leave the count at 0.
                If value < 0 Then value = 0
                Return value <> Me.NumberOfSections

            Case SyncKey.FinishedSideOffset
                ' A side offset needs a sync when either side disagrees with the answer. This
                ' matches the copy-left-to-right step in SyncFromAssignedQuestion.
                If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningOffsets.LeftSideOffset, TargetQuestion) OrElse
                   AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningOffsets.RightSideOffset, TargetQuestion) Then
                    Return True
                End If
                Return False

            Case SyncKey.FinishedTopOffset
                If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningOffsets.TopOffset, TargetQuestion) Then
                    Return True
                End If
                Return False

            Case SyncKey.TrackSideOffset
                If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.TrackOffsets.LeftSideOffset, TargetQuestion) OrElse
                   AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.TrackOffsets.RightSideOffset, TargetQuestion) Then
                    Return True
                End If
                Return False

            Case SyncKey.TrackTopOffset
                If AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.TrackOffsets.TopOffset, TargetQuestion) Then
                    Return True
                End If
                Return False

            ' Keys not named here, including the dimension-only keys, never require a question
            ' sync from this class.
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Applies the "other" keys: section windows go into the cells, staged adorner data goes into
    ''' AdornerInfo, and panel adorners are resynced.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOther(PropertyName As String, TargetObject As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetObject)

        Dim i As Integer, j As Integer

        Select Case PropertyName
            Case SyncKey.Cells
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                       PropertyName, _
                                                       String.Empty, _
                                                       String.Empty, _
                                                       "SyncFromAssignedOther"))
                End If
                ' Rows walk Sections by index, which relies on Sections holding at least RowCount
                ' items; the NumberOfSections setter keeps RowCount equal to that count. Each cell
                ' gets the ADP of its section's window. It gets Nothing when the section has no
                ' window or when that ADP is not an AAdvacnedDrawingParametric.
                For i = 0 To Me.RowCount - 1
                    For j = 0 To Me.ColumnCount - 1
                        Dim adp As AAdvacnedDrawingParametric = Nothing
                        Dim win As AWindow = Me.Sections(i).AssignedWindow
                        If win IsNot Nothing Then adp = TryCast(win.ADP, AAdvacnedDrawingParametric)
                        ' SetCellADP is called only for cells whose reference differs, so
                        ' unchanged cells are not reassigned.
                        If Me.Cells IsNot Nothing AndAlso Not Object.ReferenceEquals(Me.Cells(i, j), adp) Then Me.SetCellADP(i, j, adp)
                    Next
                Next

            Case SyncKey.ImageAdorners
                ' Replaces the whole list with the entries that IsSyncRequiredForOther parsed.
                ' That check must run first for this key, because it is what fills _adornerSync.
                Me._adornerInfo.Clear()
                Me._adornerInfo.AddRange(Me._adornerSync)
                ' Dropping the staging reference means each staged list is applied only once.
                Me._adornerSync = Nothing

            ' Every panel of every section re-pulls from its own assignment, so new adorner
            ' settings reach the panels. Sections or panel lists that are Nothing are skipped.
            Case SyncKey.SyncPanelAdorners
                If Me.Sections IsNot Nothing Then
                    For Each section In Me.Sections
                        If section.Panels IsNot Nothing Then
                            For Each panel In section.Panels
                                panel.SyncFromAssigned()
                            Next
                        End If
                    Next
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Besides answering whether a key needs a sync, the ImageAdorners branch parses the question
    ''' group. It stores the result for SyncFromAssignedOther and for the SyncPanelAdorners check.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForOther(PropertyName As String, TargetOther As Object) As Boolean
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True

        Dim i As Integer, j As Integer

        Select Case PropertyName
            Case SyncKey.Cells
                ' With no sections there is nothing to place in the cells.
                If Me.Sections Is Nothing Then Return False
                ' A grid that is not one column by one row per section always needs a sync. Or
                ' evaluates both comparisons, not just the first.
                If Me.ColumnCount <> 1 Or Me.RowCount <> Me.Sections.Count Then Return True
                For i = 0 To Me.RowCount - 1
                    For j = 0 To Me.ColumnCount - 1
                        Dim adp As AAdvacnedDrawingParametric = Nothing
                        Dim win As AWindow = Me.Sections(i).AssignedWindow
                        If win IsNot Nothing Then adp = TryCast(win.ADP, AAdvacnedDrawingParametric)
                        ' Otherwise a sync is needed as soon as one cell holds a different object
                        ' than its section window's ADP. When Cells is Nothing, or every cell
                        ' matches, control reaches the final Return False.
                        If Me.Cells IsNot Nothing AndAlso Not Object.ReferenceEquals(Me.Cells(i, j), adp) Then Return True
                    Next
                Next

            Case SyncKey.ImageAdorners

                ' A target that is not a QuestionGroup reports no change and leaves the staged
                ' list and the panel flag untouched.
                Dim questionGroup = TryCast(TargetOther, QuestionGroup)
                If questionGroup Is Nothing Then Return False
                _adornerSync = New List(Of GarageDoorImageAdornerInfo)

                Dim info As New List(Of GarageDoorImageAdornerInfo)
                ' Builds the pattern ^(.*) Image$. It matches backend names that end in " Image"
                ' and captures everything before that suffix as the adorner name.
                Dim template As String = String.Format("{0} Image", "^(.*)") & "$"

                For Each question As Question In questionGroup.Questions
                    ' For example, a question with BackendName "Handle Image" gives an entry named
                    ' "Handle" whose ImagePath is that question's string answer. Names without the
                    ' suffix are ignored.
                    Dim m = Regex.Match(question.BackendName, template)
                    If m.Success Then
                        info.Add(New GarageDoorImageAdornerInfo() With {.Name = m.Groups(1).Value,
                                                                        .ImagePath = question.CurrentStringValue})
                    End If
                Next

                Dim adorner As Question
                For Each item In info
                    ' The companion questions are found by name, for example "Handle Size",
                    ' "Handle Offset" and "Handle Positions". A missing one leaves the matching
                    ' answer unset.
                    adorner = questionGroup.Questions($"{item.Name} Size")
                    If adorner IsNot Nothing Then item.SizeAnswer = adorner.CurrentStringValue

                    adorner = questionGroup.Questions($"{item.Name} Offset")
                    If adorner IsNot Nothing Then item.OffsetAnswer = adorner.CurrentStringValue

                    adorner = questionGroup.Questions($"{item.Name} Positions")
                    If adorner IsNot Nothing Then item.LocationsAnswer = adorner.CurrentStringValue

                    _adornerSync.Add(item)
                Next

                ' The list counts as changed when the counts differ, or when any current entry is
                ' not found in the new list using the type's equality. With equal counts, a
                ' current list of A,B against a new list of A,C reports a change.
                Dim revalue As Boolean = AdornerInfo.Count <> _adornerSync.Count
                revalue = revalue OrElse Not AdornerInfo.All(Function(existingInfo) _adornerSync.Contains(existingInfo))
                ' The result is remembered so that the SyncPanelAdorners key returns the same
                ' decision later.
                _syncPanelAdornersNeeded = revalue
                Return revalue

            Case SyncKey.SyncPanelAdorners
                ' Relies on the flag set by the ImageAdorners check. Before any such check has
                ' run, it is False.
                Return _syncPanelAdornersNeeded

        End Select

        Return False

    End Function

    ''' <summary>
    ''' Pushes the derived sizes to their bound dimensions, converted to Single and marked
    ''' AnsweredBy.AutoSynch. The derived values are recomputed from Width, Height and the offsets
    ''' on each call.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedDimension(PropertyName As String, TargetDimension As Dimension)
        MyBase.SyncToAssignedDimension(PropertyName, TargetDimension)

        Select Case PropertyName
            Case SyncKey.FinishedWidth
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                            PropertyName, _
                                                            TargetDimension.Value.ToString, _
                                                            Me.FinishedOpeningWidth.ToString(), _
                                                            "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.FinishedOpeningWidth), AnsweredBy.AutoSynch)

            Case SyncKey.FinishedHeight
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                            PropertyName, _
                                                            TargetDimension.Value.ToString, _
                                                            Me.FinishedOpeningHeight.ToString(), _
                                                            "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.FinishedOpeningHeight), AnsweredBy.AutoSynch)

            Case SyncKey.TrackWidth
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                            PropertyName, _
                                                            TargetDimension.Value.ToString, _
                                                            Me.TrackWidth.ToString(), _
                                                            "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.TrackWidth), AnsweredBy.AutoSynch)

            Case SyncKey.TrackHeight
                If Me.HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, _
                                                            PropertyName, _
                                                            TargetDimension.Value.ToString, _
                                                            Me.TrackHeight.ToString(), _
                                                            "SyncToAssignedDimension"))
                End If
                TargetDimension.SetValueAndAnsweredBy(Convert.ToSingle(Me.TrackHeight), AnsweredBy.AutoSynch)

            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Each derived size is compared with its dimension through ShouldSyncAdpProperty. A True
    ''' result from the base returns at once.
    ''' </summary>
    Protected Friend Overrides Function IsSyncRequiredForDimension(PropertyName As String, TargetDimension As ParadigmPlus.Dimension) As Boolean
        If MyBase.IsSyncRequiredForDimension(PropertyName, TargetDimension) Then Return True

        Select Case PropertyName
            Case SyncKey.FinishedWidth
                Return AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningWidth, TargetDimension, True)

            Case SyncKey.FinishedHeight
                Return AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.FinishedOpeningHeight, TargetDimension, True)

            Case SyncKey.TrackWidth
                Return AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.TrackWidth, TargetDimension, True)

            Case SyncKey.TrackHeight
                Return AAdvacnedDrawingParametric.ShouldSyncAdpProperty(Me.TrackHeight, TargetDimension, True)

            Case Else
                Return False
        End Select
    End Function

#End Region 'end Protected Methods

#Region " Public Methods"

    ''' <summary>
    ''' A single column means each section occupies exactly one row. The Cells checks and
    ''' AllowParentChangeMySizingMethod rely on this.
    ''' </summary>
    Public Sub New()
        Me.ColumnCount = 1
    End Sub

    ''' <summary>
    ''' Override for GetChildADPs(). Adds a flat list of the Sections to the collection
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        ' Base children come first, then each section, each followed directly by its own children
        ' when searching recursively. With two sections S1 and S2, the recursive order is: base
        ' items, S1, S1's children, S2, S2's children.
        Dim retVal As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        'Add Sections
        If Me.Sections IsNot Nothing Then
            For Each section In Me.Sections
                retVal.Add(section)
                If SearchRecursively = True Then
                    retVal.AddRange(section.GetChildADPs(SearchRecursively))
                End If
            Next
        End If

        Return retVal.ToArray
    End Function

    ''' <summary>
    ''' Called when this parametric is recalculated. Raises the recalculated notification and requests a sync to the window.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        ' Base processing runs first, and then observers are told about the recalculation.
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        ' The sync-to-window request is made only when syncing is enabled, so a recalculation can
        ' run without writing back to the window.
        If Me.SyncingEnabled = True Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    Public Overrides Function AllowChildSizingMethodChange(sourceADP As AAdvacnedDrawingParametric, lastSourceADP As AAdvacnedDrawingParametric, measurement As ExtendedMeasurementTypes, newSizingMethod As MeasurementSizingMethods, changeIfUserSpecified As Boolean, output As List(Of AAdvacnedDrawingParametric)) As Boolean
        ' Passes straight through to the base implementation.
        Return MyBase.AllowChildSizingMethodChange(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, output)
    End Function

    Public Overrides Function AllowParentChangeMySizingMethod(sourceADP As AAdvacnedDrawingParametric, lastSourceADP As AAdvacnedDrawingParametric, measurement As ExtendedMeasurementTypes, newSizingMethod As MeasurementSizingMethods, changeIfUserSpecified As Boolean, output As List(Of AAdvacnedDrawingParametric)) As Boolean
        ' The base result is returned unchanged; only the output list may be altered below.
        Dim retVal As Boolean = MyBase.AllowParentChangeMySizingMethod(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, output)

        Select Case measurement
            Case ExtendedMeasurementTypes.Width
                ' With a single column, a width change leaves nothing in output, even entries the
                ' base added. The same holds for a height change when there is exactly one row.
                If Me.ColumnCount = 1 Then
                    output.Clear()
                End If
            Case ExtendedMeasurementTypes.Height
                If Me.RowCount = 1 Then
                    output.Clear()
                End If
        End Select

        Return retVal
    End Function

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        ' The base handles the standard attributes first, and its return value is passed back
        ' unchanged.
        Dim foundAttributeName As String = MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        Select Case SourceNode.Name
            Case SyncKey.Cells
                ' After the Cells node loads, Sections and the count are rebuilt from column 0 of
                ' the grid. The fields are written directly, so the NumberOfSections setter does
                ' not create new sections or raise events. Each non-Nothing cell must be a
                ' GarageDoorSectionParametric, or CType throws.
                Dim rows As Integer = Me.RowCount
                Me._numberOfSections = rows
                Me._sections = New List(Of GarageDoorSectionParametric)(rows)
                For i = 0 To rows - 1
                    Me._sections.Add(CType(Me.Cells(i, 0), GarageDoorSectionParametric))
                Next
        End Select

        Return foundAttributeName
    End Function

    ''' <summary>
    ''' The custom section-count question is shown only in three cases: there is no paired standard
    ''' question, the standard question has no answer, or its answer's FloatValue equals -99.0F. In
    ''' every other case it is hidden.
    ''' </summary>
    Public Overrides Sub FilterAssignedQuestions()
        MyBase.FilterAssignedQuestions()

        Dim question As Question = Me.PropertyToQuestion(SyncKey.NumberOfSections)
        Dim standardQuestion As Question = Nothing
        If _standardQuestionForCustom.TryGetValue(SyncKey.NumberOfSections, standardQuestion) Then
            question.Visible = standardQuestion Is Nothing OrElse standardQuestion.CurrentAnswer Is Nothing OrElse standardQuestion.CurrentAnswer.FloatValue = -99.0F
        End If
    End Sub

    ''' <summary>
    ''' Acts only when sourceDimension is one of the four derived dimensions bound in
    ''' ResetPropertyBindings. AndAlso binds tighter than OrElse, so each lookup is tested together
    ''' with its own identity check.
    ''' </summary>
    Protected Overrides Sub FilterAssignedDimension(sourceDimension As Dimension)
        MyBase.FilterAssignedDimension(sourceDimension)
        Dim dimension As Dimension = Nothing
        If PropertyToDimension.TryGetValue(SyncKey.FinishedWidth, dimension) AndAlso dimension Is sourceDimension OrElse
           PropertyToDimension.TryGetValue(SyncKey.FinishedHeight, dimension) AndAlso dimension Is sourceDimension OrElse
           PropertyToDimension.TryGetValue(SyncKey.TrackWidth, dimension) AndAlso dimension Is sourceDimension OrElse
           PropertyToDimension.TryGetValue(SyncKey.TrackHeight, dimension) AndAlso dimension Is sourceDimension Then
            ' Such a dimension is visible only when its value is above zero, which hides a zero
            ' value and TrackWidth's -1 result. It is always locked.
            sourceDimension.Visible = sourceDimension.Value > 0
            sourceDimension.Locked = True
        End If
    End Sub

    ''' <summary>
    ''' After the base handling, each new sub-parametric immediately pulls from its assignment.
    ''' NumberOfSections calls this after SetSubUnitAttributes, so a new section already has its
    ''' index by then.
    ''' </summary>
    Protected Overrides Sub OnSubParametricAdded(ParentParametric As AAdvacnedDrawingParametric, NewParametric As AAdvacnedDrawingParametric)
        MyBase.OnSubParametricAdded(ParentParametric, NewParametric)
        NewParametric.SyncFromAssigned()
    End Sub

    Public Overrides Sub CopyFromExisting(ByVal sourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(sourceObject)

        ' Only another GarageDoorParametric contributes garage-specific state. Any other source
        ' gets only the base copy.
        Dim source As GarageDoorParametric = TryCast(sourceObject, GarageDoorParametric)

        If source IsNot Nothing Then
            'load the new answers
            If source.Sections IsNot Nothing Then Me.Sections = source.Sections
            Me.NumberOfSections = source.NumberOfSections

            ' The offset objects are assigned from the source as whole objects, not value by
            ' value.
            Me.FinishedOpeningOffsets = source.FinishedOpeningOffsets
            Me.TrackOffsets = source.TrackOffsets
        End If
    End Sub

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        ' Returns a fresh door, whose constructor has already set the single column.
        Return New GarageDoorParametric()
    End Function

#End Region 'end Public Methods

End Class
