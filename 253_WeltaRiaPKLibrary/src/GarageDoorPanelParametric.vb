' Models one garage door panel. It keeps its image adorners in step with the adorner infos
' published by the enclosing garage door, and writes its panel and section numbers into locked
' questions. ResetPropertyBindings registers the sync keys. For each key, IsSyncRequiredForOther
' compares state and stores the pending work in _adornerPanelInfoSync or _syncImageAdorners, and
' SyncFromAssignedOther then applies that stored work. The image-adorner step reads _adornerInfos
' as set by the adorner-info step, so the info sync has to land first for new infos to produce
' adorners. Recalculation also recalculates the adorners, and the panel number is persisted
' through custom XML serialization.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia
Imports System.Xml
Imports System.Drawing

Public Class GarageDoorPanelParametric
    Inherits AGarageDoorParametric

#Region "public members"
    ''' <summary>
    ''' One-based, set from an index by SetSubUnitAttributes or read back from XML.
    ''' </summary>
    Private _panelNumber As Integer
    ''' <summary>
    ''' Created empty only when the parent garage door exposes "ImageAdorners", in the same branch
    ''' that registers the adorner sync keys that read it.
    ''' </summary>
    Private _adornerInfos As List(Of GarageDoorImageAdornerInfo)

#End Region

#Region "public properties"

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.GarageDoorPanel
        End Get
    End Property
    Public ReadOnly Property PanelNumber As Integer
        Get
            Return _panelNumber
        End Get
    End Property
    ''' <summary>
    ''' Returns -1 when there is no parent or the parent is not a section.
    ''' </summary>
    Public ReadOnly Property SectionNumber As Integer
        Get
            If ParentADP IsNot Nothing AndAlso ParentADP.Type = AdvancedDrawingParametricTypes.GarageDoorSection Then
                Return DirectCast(ParentADP, GarageDoorSectionParametric).SectionNumber
            Else
                Return -1
            End If
        End Get
    End Property
#End Region

#Region "constructor"

    Public Sub New()
        SubUnitCreationAttributes.ShownSeparate = True
        RowCount = 0
        ColumnCount = 0
    End Sub
#End Region

#Region "public functions"

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    ''' <summary>
    ''' Panel index 2 in section 1 gives PanelNumber 3, SubUnitName "Garage Door Panel 3" and
    ''' LayerName "Garage Door Panel 1-3". The number is stored on this instance, and both names
    ''' read it from here.
    ''' </summary>
    Protected Friend Sub SetSubUnitAttributes(ByRef newPanel As GarageDoorPanelParametric, panelIndex As Integer, sectionNumber As Integer)
        _panelNumber = panelIndex + 1

        newPanel.SubUnitCreationAttributes.SubUnitType = SubUnitTypes.GarageDoorPanel
        newPanel.SubUnitCreationAttributes.SubUnitName = String.Join(" ", New String() {"Garage Door Panel", PanelNumber.ToString})
        newPanel.Shape = ExtendedShapes.Rectangle
        newPanel.DrawingSettings.UseAssignedWindowNameForLayerName = False

        newPanel.DrawingSettings.LayerName = String.Format("{0} {1}-{2}", "Garage Door Panel", sectionNumber.ToString, PanelNumber.ToString)
    End Sub

    ''' <summary>
    ''' Starts at this panel itself and walks ParentADP links upward, returning Nothing if no
    ''' ancestor is a garage door.
    ''' </summary>
    Public Function GetParentGarageDoorAdp() As GarageDoorParametric
        Dim curParent As AAdvacnedDrawingParametric = Me
        Do While curParent IsNot Nothing
            If curParent.Type = AdvancedDrawingParametricTypes.GarageDoor Then
                Return DirectCast(curParent, GarageDoorParametric)
            End If
            curParent = curParent.ParentADP
        Loop
        Return Nothing
    End Function

#End Region

#Region "overridden methods"

    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New GarageDoorPanelParametric()
    End Function

    ''' <summary>
    ''' The adorner-info key is bound to the parent garage door's AdornerInfo. The image-adorner key
    ''' is bound to Nothing only so that its sync check runs. Each bound question must be an Integer
    ''' question, otherwise InvalidOperationException is thrown.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        Dim parentAdp = GetParentGarageDoorAdp()
        If parentAdp IsNot Nothing AndAlso parentAdp.PropertyToOther.ContainsKey("ImageAdorners") Then
            PropertyToOther.Add(SyncKey.AdornerInfo, parentAdp.AdornerInfo)
            PropertyToOther.Add(SyncKey.ImageAdorner, Nothing)
            _adornerInfos = New List(Of GarageDoorImageAdornerInfo)
        End If

        If AssignedWindow IsNot Nothing Then
            Dim garageDoorQuestions = AssignedWindow.QuestionGroups("Garage Door Questions")
            If garageDoorQuestions IsNot Nothing Then
                ' ReSharper disable ExpressionIsAlwaysNull
                Dim panelNumberQuestion As Question = garageDoorQuestions.Questions.Item(CType(Nothing, String))
                ' ReSharper restore ExpressionIsAlwaysNull
                If panelNumberQuestion IsNot Nothing Then
                    If panelNumberQuestion.QuestionType <> QuestionTypes.Integer Then
                        Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat, Nothing, QuestionTypes.Integer))
                    End If
                    PropertyToQuestion.Add(SyncKey.PanelNumber, panelNumberQuestion)
                End If

                ' ReSharper disable ExpressionIsAlwaysNull
                Dim sectionNumberQuestion As Question = garageDoorQuestions.Questions.Item(CType(Nothing, String))
                ' ReSharper restore ExpressionIsAlwaysNull
                If sectionNumberQuestion IsNot Nothing Then
                    If sectionNumberQuestion.QuestionType <> QuestionTypes.Integer Then
                        Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat, Nothing, QuestionTypes.Integer))
                    End If
                    PropertyToQuestion.Add(SyncKey.SectionNumber, sectionNumberQuestion)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' For adorner infos, the incoming list is cut down to the infos with a position on this panel
    ''' and compared with _adornerInfos as sets. For example, holding [A] against incoming [A, B]
    ''' differs in count and needs a sync. A target that is not such a list counts as no infos. The
    ''' filtered list is kept for SyncFromAssignedOther.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForOther(ByVal PropertyName As String, ByVal TargetOther As Object) As Boolean
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True
        Select Case PropertyName
            Case SyncKey.AdornerInfo
                Dim parentAdp = GetParentGarageDoorAdp()
                Dim infos = TryCast(TargetOther, IReadOnlyList(Of GarageDoorImageAdornerInfo))

                If infos Is Nothing AndAlso _adornerInfos.Count = 0 Then
                    Return False
                End If

                _adornerPanelInfoSync = New List(Of GarageDoorImageAdornerInfo)
                ' ReSharper disable once PossibleNullReferenceException
                If infos IsNot Nothing Then _adornerPanelInfoSync.AddRange(From info In infos Where AdornerInfoIsForPanel(info))

                If _adornerInfos.Count <> _adornerPanelInfoSync.Count Then
                    Return True
                End If

                If _adornerInfos.All(Function(x) _adornerPanelInfoSync.Contains(x)) _
                    AndAlso _adornerPanelInfoSync.All(Function(x) _adornerInfos.Contains(x)) _
                Then
                   Return False
                End If

                Return True

            ' Builds the pending list of (info, adorner, position) triples. Every existing
            ' "PanelImage:" adorner starts out as a leftover, and each one matched by key is
            ' struck off that list.
            Case SyncKey.ImageAdorner
                _syncImageAdorners = New List(Of Tuple(Of GarageDoorImageAdornerInfo, GarageDoorImageAdorner, GarageDoorImageAdorner.Position))
                Dim validAdornersFromA = (From kvp In Adorners Where kvp.Key.StartsWith(AdornerKeyPrefix) Select kvp.Value).ToList

                For Each info In _adornerInfos
                    ' An invalid info is skipped, so its existing adorners stay on the leftover
                    ' list.
                    Dim positions = info.GetLocationsForPanel(Me)
                    If Not info.IsValid Then Continue For

                    For Each location In positions
                        Dim oldAdorner As AADPAdorner = Nothing
                        Dim newAdorner As GarageDoorImageAdorner = Nothing

                        ' The key combines the position text with the info name, e.g.
                        ' "PanelImage:S1P2RT-0:Logo", so one info placed at two positions gets two
                        ' adorners.
                        Dim newAdornerKey As String = $"{AdornerKeyPrefix}{location}:{info.Name}"

                        If Adorners.TryGetValue(newAdornerKey, oldAdorner) Then
                            newAdorner = TryCast(oldAdorner, GarageDoorImageAdorner)
                        End If

                        If newAdorner IsNot Nothing Then
                            validAdornersFromA.Remove(newAdorner)

                            If AdornerSyncNeeded(info, newAdorner, location) Then
                                _syncImageAdorners.Add(New Tuple(Of GarageDoorImageAdornerInfo, GarageDoorImageAdorner, GarageDoorImageAdorner.Position)(info, newAdorner, location))
                            End If
                            Continue For
                        End If

                        ' A new adorner is stored under its key at once and queued so that the
                        ' sync fills in its image, size and location.
                        newAdorner = New GarageDoorImageAdorner(Me)
                        Adorners(newAdornerKey) = newAdorner
                        _syncImageAdorners.Add(New Tuple(Of GarageDoorImageAdornerInfo, GarageDoorImageAdorner, GarageDoorImageAdorner.Position)(info, newAdorner, location))
                    Next
                Next

                ' Leftover adorners that still carry an image path are queued with no info.
                For Each adorner As GarageDoorImageAdorner In validAdornersFromA
                    If String.IsNullOrEmpty(adorner.DrawingSettings.ImagePath) Then Continue For

                    _syncImageAdorners.Add(New Tuple(Of GarageDoorImageAdornerInfo, GarageDoorImageAdorner, GarageDoorImageAdorner.Position)(Nothing, adorner, adorner.ImageLocation))
                Next

                ' An empty list is turned into Nothing, so the return value tells whether any
                ' adorner work is pending.
                If _syncImageAdorners.Count < 1 Then
                    _syncImageAdorners = Nothing
                End If

                Return _syncImageAdorners IsNot Nothing
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Applies the work stored by IsSyncRequiredForOther for the same key. Infos replace the list
    ''' contents in place. For each queued adorner, old-versus-new differences are logged when
    ''' history is on, before the info's values overwrite them.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOther(ByVal PropertyName As String, ByVal TargetOther As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetOther)

        Select Case PropertyName

            Case SyncKey.AdornerInfo
                _adornerInfos.Clear()
                _adornerInfos.AddRange(_adornerPanelInfoSync)
            Case SyncKey.ImageAdorner
                For Each t In _syncImageAdorners

                    Dim adorner = t.Item2
                    If HistoryEnabled Then
                        If adorner.DrawingSettings.ImagePath <> t.Item1.ImagePath Then
                            AddPkLogEntry(CreatePkLogSyncEntry(NameOf(GarageDoorImageAdorner), NameOf(GarageDoorImageAdornerInfo.ImagePath), adorner.DrawingSettings.ImagePath, t.Item1.ImagePath, NameOf(SyncFromAssignedOther)))
                        End If
                        If adorner.DrawingSettings.LayerName <> t.Item1.Name Then
                            AddPkLogEntry(CreatePkLogSyncEntry(NameOf(GarageDoorImageAdorner), NameOf(ADPDrawingSettings.LayerName), adorner.DrawingSettings.LayerName, t.Item1.Name, NameOf(SyncFromAssignedOther)))
                        End If
                        If Not GeneralMath.EqualWithinTolerance(adorner.XOffset, t.Item1.XOffset, SyncDoubleDelta) Then
                            AddPkLogEntry(CreatePkLogSyncEntry(NameOf(GarageDoorImageAdorner), NameOf(GarageDoorImageAdornerInfo.XOffset), adorner.XOffset.ToString, t.Item1.XOffset.ToString, NameOf(SyncFromAssignedOther)))
                        End If
                        If Not GeneralMath.EqualWithinTolerance(adorner.YOffset, t.Item1.YOffset, SyncDoubleDelta) Then
                            AddPkLogEntry(CreatePkLogSyncEntry(NameOf(GarageDoorImageAdorner), NameOf(GarageDoorImageAdornerInfo.YOffset), adorner.YOffset.ToString, t.Item1.YOffset.ToString, NameOf(SyncFromAssignedOther)))
                        End If
                        If Not GeneralMath.EqualWithinTolerance(adorner.Width, t.Item1.Width, SyncDoubleDelta) Then
                            AddPkLogEntry(CreatePkLogSyncEntry(NameOf(GarageDoorImageAdorner), NameOf(GarageDoorImageAdornerInfo.Width), adorner.Width.ToString, t.Item1.Width.ToString, NameOf(SyncFromAssignedOther)))
                        End If
                        If Not GeneralMath.EqualWithinTolerance(adorner.Height, t.Item1.Height, SyncDoubleDelta) Then
                            AddPkLogEntry(CreatePkLogSyncEntry(NameOf(GarageDoorImageAdorner), NameOf(GarageDoorImageAdornerInfo.Height), adorner.Height.ToString, t.Item1.Height.ToString, NameOf(SyncFromAssignedOther)))
                        End If
                        If adorner.ImageLocation <> t.Item3 Then
                            AddPkLogEntry(CreatePkLogSyncEntry(NameOf(GarageDoorImageAdorner), NameOf(GarageDoorImageAdorner.ImageLocation), adorner.ImageLocation.ToString, t.Item3.ToString, NameOf(SyncFromAssignedOther)))
                        End If
                    End If
                    adorner.DrawingSettings.ImagePath = t.Item1.ImagePath
                    adorner.DrawingSettings.ImagePath = t.Item1.ImagePath
                    adorner.DrawingSettings.LayerName = t.Item1.Name
                    adorner.XOffset = t.Item1.XOffset
                    adorner.YOffset = t.Item1.YOffset
                    adorner.Width = t.Item1.Width
                    adorner.Height = t.Item1.Height
                    adorner.ImageLocation = t.Item3
                Next
                ' Clears the pending work so that a later sync cannot replay it.
                _syncImageAdorners = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Checks the same fields that the image-adorner sync writes. Doubles match within
    ''' SyncDoubleDelta, so an XOffset of 10.0 against 10.0005 needs no sync.
    ''' </summary>
    Private Function AdornerSyncNeeded(info As GarageDoorImageAdornerInfo, adorner As GarageDoorImageAdorner, imageLocation As GarageDoorImageAdorner.Position) As Boolean
        If adorner.DrawingSettings.LayerName <> info.Name Then Return True

        If adorner.DrawingSettings.ImagePath <> info.ImagePath Then Return True

        If Not GeneralMath.EqualWithinTolerance(adorner.XOffset, info.XOffset, SyncDoubleDelta) Then Return True

        If Not GeneralMath.EqualWithinTolerance(adorner.YOffset, info.YOffset, SyncDoubleDelta) Then Return True

        If Not GeneralMath.EqualWithinTolerance(adorner.Width, info.Width, SyncDoubleDelta) Then Return True

        If Not GeneralMath.EqualWithinTolerance(adorner.Height, info.Height, SyncDoubleDelta) Then Return True

        If adorner.ImageLocation <> imageLocation Then Return True

        Return False
    End Function

    ''' <summary>
    ''' The question value is converted with CInt, so 2.6 compares as 3.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        If MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion) Then Return True
        Select Case PropertyName
            Case SyncKey.PanelNumber
                Return (PanelNumber <> CInt(TargetQuestion.CurrentFloatValue))
            Case SyncKey.SectionNumber
                Return SectionNumber <> CInt(TargetQuestion.CurrentFloatValue)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Logs the question's old value against the panel's value, then answers the question as the
    ''' program.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncToAssignedQuestion(PropertyName, TargetQuestion)
        Select Case PropertyName
            Case SyncKey.PanelNumber
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, PropertyName, TargetQuestion.CurrentFloatValue.ToString, PanelNumber.ToString, NameOf(SyncToAssignedQuestion)))
                End If
                TargetQuestion.SetCurrentFloatValueAndAnsweredBy(PanelNumber, AnsweredBy.Program)
            Case SyncKey.SectionNumber
                If HistoryEnabled Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType.Name, PropertyName, TargetQuestion.CurrentFloatValue.ToString, SectionNumber.ToString, NameOf(SyncToAssignedQuestion)))
                End If
                TargetQuestion.SetCurrentFloatValueAndAnsweredBy(SectionNumber, AnsweredBy.Program)
        End Select
    End Sub


    ''' <summary>
    ''' An info with no positions, or an empty position list, never applies to a panel.
    ''' </summary>
    Private Function AdornerInfoIsForPanel(ByVal info As GarageDoorImageAdornerInfo) As Boolean
        If info.Positions Is Nothing Then Return False
        If info.Positions.Count < 1 Then Return False

        If info.Positions.Any(AddressOf PositionIsForPanel) Then Return True

        Return False
    End Function
    ''' <summary>
    ''' Both numbers must match, so S1P3 does not apply to panel 3 of section 2.
    ''' </summary>
    Private Function PositionIsForPanel(ByVal position As GarageDoorImageAdorner.Position) As Boolean
        If position.PanelNumber <> PanelNumber OrElse
           position.SectionNumber <> SectionNumber _
        Then Return False
        Return True
    End Function

#Region "save / load"

    ''' <summary>
    ''' Writes the panel number as a value attribute on its own element, which
    ''' LoadCustomSerialization reads back.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement(SerialPanelNumber, Nothing)
        Writer.WriteAttributeString(SerializationAttributeValue, PanelNumber.ToString)
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Integer.Parse throws on non-numeric text. An empty string is returned once the node is
    ''' handled, and any other node goes to the base.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Select Case SourceNode.Name
            Case SerialPanelNumber
                _panelNumber = Integer.Parse(FoundStandardValue)
            Case Else
                Return MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select

        Return String.Empty
    End Function

#End Region

    ''' <summary>
    ''' Runs after the base so that any adorner recalculation it triggers reads the panel's updated
    ''' bounds, since the adorners place themselves from those bounds.
    ''' </summary>
    Public Overrides Sub Recalculate(RecalculationSource As AAdvacnedDrawingParametric, LastRecalculationSource As AAdvacnedDrawingParametric, RecalculationDirection As RecalculationDirections)
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        RecalculateAdorners()
    End Sub

    ''' <summary>
    ''' Panel and section numbers are set by the program, so their questions are locked against user
    ''' edits.
    ''' </summary>
    Public Overrides Sub FilterAssignedQuestions()
        MyBase.FilterAssignedQuestions()
        For Each kvp In PropertyToQuestion
            Select Case kvp.Key
                Case SyncKey.PanelNumber, SyncKey.SectionNumber
                    kvp.Value.Locked = True
            End Select
        Next
    End Sub

#End Region

#Region "public constants"

    ''' <summary>
    ''' Keys shared by the property maps and the Select Case branches, so a key renamed in one place
    ''' must match in the others.
    ''' </summary>
    Public Structure SyncKey
        Const ImageAdorner = "SyncImageAdorner"
        Const AdornerInfo = "SyncAdornerInfo"
        Const PanelNumber = "PanelNumber"
        Const SectionNumber = "SectionNumber"
    End Structure

#End Region


#Region "private members"

    Private Const SerialPanelNumber = "PanelNumber"
    ''' <summary>
    ''' Marks the adorners this panel owns inside the shared Adorners dictionary, and only entries
    ''' with this prefix are ever treated as leftovers.
    ''' </summary>
    Private Const AdornerKeyPrefix = "PanelImage:"
    ''' <summary>
    ''' Tolerance for comparing offsets and sizes, so that floating-point noise does not trigger a
    ''' sync.
    ''' </summary>
    Private Const SyncDoubleDelta = 0.001

    ''' <summary>
    ''' Pending state that lives only from a sync check until the matching SyncFromAssignedOther.
    ''' </summary>
    Private _adornerPanelInfoSync As List(Of GarageDoorImageAdornerInfo)
    Private _syncImageAdorners As List(Of Tuple(Of GarageDoorImageAdornerInfo, GarageDoorImageAdorner, GarageDoorImageAdorner.Position))

#End Region

End Class
