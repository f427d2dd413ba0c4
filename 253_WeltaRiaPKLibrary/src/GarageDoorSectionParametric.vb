' Models one garage door section as a single-row grid of panel parametrics, one column per panel,
' and keeps it in step with the questions of its assigned window. Setting NumberOfPanels creates
' or removes panel objects and resizes the grid to match. ResetPropertyBindings maps the panel
' count, the section number and the cell contents to their questions or other targets, and the
' Sync and IsSyncRequired overrides use those maps to move values in each direction. The Cells
' sync places each panel's window drawing into the matching cell. The section number is set
' through SetSubUnitAttributes, saved as its own XML element, and on load the panel list is
' rebuilt from the loaded cells.
Imports System.Xml
Imports ZALDETIA.Interface
Imports WeltaRia.RenderControl
Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary
Imports ZALDETIA.Data
Imports ZALDETIA.DataInterface
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.AppConfig

Public Class GarageDoorSectionParametric
    Inherits AGarageDoorParametric


    ''' <summary>
    ''' Serves as both the XML element name for the section number and its key in
    ''' PropertyToQuestion.
    ''' </summary>
    Private Const SerialSectionNumber As String = "SectionNumber"
    ''' <summary>
    ''' Key names used in the binding dictionaries and in property-changed notifications, so the
    ''' same string links a property to its question or other target.
    ''' </summary>
    Public Structure SyncKey
        Public Const NumberOfPanels As String = "NumberOfPanels"
        Public Const Cells As String = "Cells"
        Public Const SectionNumber As String = "SectionNumber"
    End Structure

    ''' <summary>
    ''' The list position of each panel is its column index in Cells, which SyncFromAssignedOther
    ''' and IsSyncRequiredForOther depend on.
    ''' </summary>
    Public Property Panels() As List(Of GarageDoorPanelParametric)
        Get
            Return m_oPanels
        End Get
        Set(ByVal value As List(Of GarageDoorPanelParametric))
            m_oPanels = value
            OnPropertyChanged("Panels")
        End Set
    End Property
    Private m_oPanels As List(Of GarageDoorPanelParametric) = Nothing

    Private _numberOfPanels As Integer = 0
    Public Property NumberOfPanels() As Integer
        Get
            Return _numberOfPanels
        End Get
        Set(ByVal value As Integer)
            ' Negative requests are treated as zero, so a count of -2 behaves like 0 and removes
            ' all panels.
            value = Math.Max(value, 0)
            ' A section that had no panels gets a fresh list rather than a resized one, and each
            ' new panel gets its index and this section's number before the add notification makes
            ' it pull its own question values.
            If value > 0 AndAlso _numberOfPanels <= 0 Then
                Panels = New List(Of GarageDoorPanelParametric)()
                For i = 0 To value - 1
                    Dim oPanel As New GarageDoorPanelParametric()
                    Panels.Add(oPanel)
                    oPanel.SetSubUnitAttributes(oPanel, i, SectionNumber)
                    OnSubParametricAdded(Me, oPanel)
                Next
            ElseIf value <> _numberOfPanels Then
                ' Growing appends panels after the existing ones, numbered from the current count,
                ' so going from 3 to 5 adds panels with indexes 3 and 4.
                If Panels.Count < value Then
                    For i = Panels.Count To value - 1
                        Dim oPanel As New GarageDoorPanelParametric()
                        Panels.Add(oPanel)
                        oPanel.SetSubUnitAttributes(oPanel, i, SectionNumber)
                        OnSubParametricAdded(Me, oPanel)
                    Next
                ElseIf Panels.Count > value Then
                    ' The index stays fixed while items shift down, so going from 5 to 3 removes
                    ' index 3 twice, first the fourth panel and then the original fifth, keeping
                    ' the first three.
                    Dim i As Integer = value
                    Do Until Panels.Count = value
                        Dim oPanel As GarageDoorPanelParametric = Panels(i)
                        Panels.Remove(oPanel)
                        OnSubParametricRemoved(oPanel)
                    Loop
                End If
            End If
            _numberOfPanels = value
            ' The grid's column count follows the panel count so that Cells(0, i) lines up with
            ' Panels(i).
            Me.ColumnCount = Convert.ToInt32(NumberOfPanels)
            OnPropertyChanged(SyncKey.NumberOfPanels)
        End Set
    End Property
    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.GarageDoorSection
        End Get
    End Property

    ''' <summary>
    ''' Pairs a property key with the standard question that goes with its custom question, and the
    ''' stored value may be Nothing when the group has no standard question.
    ''' </summary>
    Private _standardQuestionForCustom As Dictionary(Of String, Question)

    Private _sectionNumber As Integer
    Public ReadOnly Property SectionNumber() As Integer
        Get
            Return _sectionNumber
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the question bindings for the current window and throws when the required group or
    ''' the custom panel-count question is missing or has the wrong type. The standard question is
    ''' optional, and the Cells entry has no target because its values come from the panels' own
    ''' windows.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()
        ' Recreated before the early return, so it is empty rather than Nothing when no window is
        ' assigned.
        _standardQuestionForCustom = New Dictionary(Of String, Question)()

        If AssignedWindow Is Nothing Then Return

        Const SubGroupName As String = "Garage Door Questions"
        Dim oGroup As QuestionGroup = AssignedWindow.QuestionGroups(SubGroupName)
        If oGroup Is Nothing Then Throw New NotImplementedException(String.Format(MessageQuestionRequiredFormat, SubGroupName, "question group", NameOf(GarageDoorConfig.GarageDoorQuestionGroupName)))
        Dim oQuestion As Question

        oQuestion = oGroup.Questions("Custom Number of Panels")
        If oQuestion Is Nothing Then Throw New NotImplementedException(String.Format(MessageQuestionRequiredFormat, SubGroupName, "garage door section question", NameOf(GarageDoorConfig.GarageDoorCustomNumberOfPanelsQuestionName)))
        If oQuestion.QuestionType <> QuestionTypes.NumericCustomSizing Then Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat, "Custom Number of Panels", QuestionTypes.NumericCustomSizing))
        PropertyToQuestion.Add(SyncKey.NumberOfPanels, oQuestion)

        oQuestion = oGroup.Questions("Number of Panels")
        If oQuestion IsNot Nothing AndAlso oQuestion.QuestionType <> QuestionTypes.Int Then Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat, "Number of Panels", QuestionTypes.Int))
        _standardQuestionForCustom.Add(SyncKey.NumberOfPanels, oQuestion)

        oQuestion = oGroup.Questions(CStr(Nothing))
        If oQuestion IsNot Nothing Then
            If oQuestion.QuestionType <> QuestionTypes.NumericCustomSizing Then Throw New InvalidOperationException(String.Format(MessageQuestionTypeFormat, Nothing, QuestionTypes.NumericCustomSizing))
            PropertyToQuestion.Add(SerialSectionNumber, oQuestion)
        End If

        PropertyToOther.Add(SyncKey.Cells, Nothing)

    End Sub

    ''' <summary>
    ''' Writes the panel count through SetValueForStandardOrCustom, so either the standard or the
    ''' custom question receives it, while the section number is always written as a macro answer.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedQuestion(PropertyName As String, TargetQuestion As Question)
        MyBase.SyncToAssignedQuestion(PropertyName, TargetQuestion)

        Select Case PropertyName
            Case SyncKey.NumberOfPanels
                If HistoryEnabled Then AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, TargetQuestion.CurrentFloatValue.ToString(), NumberOfPanels.ToString(), "SyncToAssignedQuestion"))
                SetValueForStandardOrCustom(NumberOfPanels, Me._standardQuestionForCustom(SyncKey.NumberOfPanels), TargetQuestion)
            Case SerialSectionNumber
                If HistoryEnabled Then AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, TargetQuestion.CurrentFloatValue.ToString(), SectionNumber.ToString(), "SyncToAssignedQuestion"))
                TargetQuestion.SetCurrentFloatValueAndAnsweredBy(Me.SectionNumber, AnsweredBy.Macro)
        End Select
    End Sub

    Protected Overrides Sub SyncFromAssignedQuestion(PropertyName As String, TargetQuestion As Question)
        MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)

        Select Case PropertyName
            Case SyncKey.NumberOfPanels
                If HistoryEnabled Then AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, NumberOfPanels.ToString(), TargetQuestion.CurrentFloatValue.ToString(), "SyncFromAssignedQuestion"))
                ' The value passes through the NumberOfPanels setter, so a changed answer adds or
                ' removes panel objects right away.
                Me.NumberOfPanels = GetValueFromStandardOrCustomInt(Me._standardQuestionForCustom(SyncKey.NumberOfPanels), TargetQuestion)
        End Select

    End Sub

    ''' <summary>
    ''' Returns False for keys it does not handle, which is the default result of a Visual Basic
    ''' function that reaches its end without a Return.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForQuestion(PropertyName As String, TargetQuestion As Question) As Boolean
        If MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion) Then Return True

        Dim i As Integer

        Select Case PropertyName
            Case SyncKey.NumberOfPanels
                i = GetValueFromStandardOrCustomInt(Me._standardQuestionForCustom(SyncKey.NumberOfPanels), TargetQuestion)
                ' Clamps the same way the setter does, so a negative answer compared with a count
                ' of 0 does not cause a sync on every pass.
                If i < 0 Then i = 0
                Return i <> NumberOfPanels
            Case SerialSectionNumber
                Return SectionNumber <> Convert.ToInt32(TargetQuestion.CurrentFloatValue)
        End Select

    End Function

    ''' <summary>
    ''' Fills each cell with the drawing parametric of the matching panel's window, or Nothing when
    ''' the panel has no window. It relies on ColumnCount equalling Panels.Count.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOther(PropertyName As String, TargetObject As Object)
        MyBase.SyncFromAssignedOther(PropertyName, TargetObject)

        Select Case PropertyName
            Case SyncKey.Cells
                If HistoryEnabled Then AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, String.Empty, String.Empty, "SyncFromAssignedOther"))
                For iRow As Integer = 0 To RowCount - 1
                    For iColumn As Integer = 0 To ColumnCount - 1
                        Dim autoADPChild As AAdvacnedDrawingParametric = Nothing
                        Dim autoWindow As AWindow = Panels(iColumn).AssignedWindow
                        If autoWindow IsNot Nothing Then autoADPChild = TryCast(autoWindow.ADP, AAdvacnedDrawingParametric)
                        If Cells IsNot Nothing AndAlso Cells(iRow, iColumn) IsNot autoADPChild Then
                            SetCellADP(iRow, iColumn, autoADPChild)
                        End If
                    Next
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Returns True when the grid shape no longer matches the panels, that is when the column count
    ''' differs from the panel count or there is more than one row, or when any cell holds a
    ''' different object than its panel's window drawing. Without a panel list it returns False.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForOther(PropertyName As String, TargetOther As Object) As Boolean
        If MyBase.IsSyncRequiredForOther(PropertyName, TargetOther) Then Return True

        Select Case PropertyName
            Case SyncKey.Cells
                If Not Panels Is Nothing Then
                    If Not ColumnCount = Panels.Count Or Not RowCount = 1 Then Return True
                    For iRow As Integer = 0 To RowCount - 1
                        For iColumn As Integer = 0 To ColumnCount - 1
                            Dim autoADPChild As AAdvacnedDrawingParametric = Nothing
                            Dim autoWindow As AWindow = Panels(iColumn).AssignedWindow
                            If autoWindow IsNot Nothing Then autoADPChild = TryCast(autoWindow.ADP, AAdvacnedDrawingParametric)
                            If Cells IsNot Nothing AndAlso Cells(iRow, iColumn) IsNot autoADPChild Then Return True
                        Next
                    Next
                End If

        End Select
    End Function

    ''' <summary>
    ''' Shows the custom panel-count question only when the standard question is missing,
    ''' unanswered, or answered with a float value of -99. The section number question is locked, so
    ''' it can only be set from code.
    ''' </summary>
    Public Overrides Sub FilterAssignedQuestions()
        MyBase.FilterAssignedQuestions()

        Dim oNumQuestion As Question = PropertyToQuestion(SyncKey.NumberOfPanels)
        Dim oStandardQuestion As Question = Nothing
        If _standardQuestionForCustom.TryGetValue(SyncKey.NumberOfPanels, oStandardQuestion) Then
            oNumQuestion.Visible = (oStandardQuestion Is Nothing OrElse oStandardQuestion.CurrentAnswer Is Nothing OrElse oStandardQuestion.CurrentAnswer.FloatValue = -99)
        End If

        Dim oSectionQuestion As Question = Nothing
        If PropertyToQuestion.TryGetValue(SerialSectionNumber, oSectionQuestion) Then
            oSectionQuestion.Locked = True
        End If
    End Sub

    Public Sub New()
        ' A section always starts with one row, so its panels are laid out as columns only.
        SubUnitCreationAttributes.ShownSeparate = True
        RowCount = 1
    End Sub

    ''' <summary>
    ''' Section numbers are one-based, so index 0 gives section 1, named "Garage Door Section 1",
    ''' and the same name is used as its drawing layer.
    ''' </summary>
    Protected Friend Sub SetSubUnitAttributes(ByVal sectionIndex As Integer)
        _sectionNumber = sectionIndex + 1
        SubUnitCreationAttributes.SubUnitType = SubUnitTypes.ContainingADP
        SubUnitCreationAttributes.SubUnitName = String.Join(" ", "Garage Door Section", SectionNumber.ToString())
        DrawingSettings.LayerName = SubUnitCreationAttributes.SubUnitName
    End Sub

    ''' <summary>
    ''' Adds the panels after the base children in list order, with each panel's own descendants
    ''' right after it when the search is recursive.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()
        Dim aolst As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        If Panels IsNot Nothing Then
            For Each pk3Panel As GarageDoorPanelParametric In Panels

                aolst.Add(pk3Panel)
                If SearchRecursively Then
                    aolst.AddRange(pk3Panel.GetChildADPs(SearchRecursively))
                End If
            Next

        End If

        Return aolst.ToArray()
    End Function

    ''' <summary>
    ''' The recalculated event is raised after the base work. A sync back to the window is requested
    ''' only while syncing is enabled.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    Public Overrides Function AllowChildSizingMethodChange(sourceADP As AAdvacnedDrawingParametric, lastSourceADP As AAdvacnedDrawingParametric, measurement As ExtendedMeasurementTypes, newSizingMethod As MeasurementSizingMethods, changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean
        Return MyBase.AllowChildSizingMethodChange(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, output)
    End Function

    ''' <summary>
    ''' Keeps the base decision but clears the list of affected children when the section has a
    ''' single column for width or a single row for height.
    ''' </summary>
    Public Overrides Function AllowParentChangeMySizingMethod(sourceADP As AAdvacnedDrawingParametric, lastSourceADP As AAdvacnedDrawingParametric, measurement As ExtendedMeasurementTypes, newSizingMethod As MeasurementSizingMethods, changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean
        Dim boo As Boolean = MyBase.AllowParentChangeMySizingMethod(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, output)
        Select Case measurement
            Case ExtendedMeasurementTypes.Width
                If ColumnCount = 1 Then output.Clear()
            Case ExtendedMeasurementTypes.Height
                If RowCount = 1 Then output.Clear()
        End Select
        Return boo
    End Function

    ''' <summary>
    ''' Writes the section number as a SectionNumber element with a value attribute, which
    ''' LoadCustomSerialization reads back.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        Writer.WriteStartElement(SerialSectionNumber)
        Writer.WriteAttributeString(SerializationAttributeValue, SectionNumber.ToString())
        Writer.WriteEndElement()
    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        ' For the Cells node, the base load fills the grid first. Then the panel count and list
        ' are rebuilt from row 0 by writing the fields directly, which skips the setter so no
        ' panels are created or removed and no change notice is raised.
        Select Case SourceNode.Name
            Case SyncKey.Cells
                Dim strResults As String = MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
                Dim PanelCount As Integer = ColumnCount
                _numberOfPanels = PanelCount
                m_oPanels = New List(Of GarageDoorPanelParametric)(PanelCount)
                For i As Integer = 0 To PanelCount - 1
                    ' DirectCast throws InvalidCastException if a loaded cell holds some other
                    ' kind of parametric.
                    m_oPanels.Add(DirectCast(Cells(0, i), GarageDoorPanelParametric))
                Next
                Return strResults
            Case SerialSectionNumber
                ' Int32.Parse throws if the stored value is not an integer.
                _sectionNumber = Int32.Parse(FoundStandardValue)
            Case Else
                Return MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
        End Select
        Return String.Empty
    End Function
    Protected Overrides Sub OnSubParametricAdded(ByVal ParentParametric As AAdvacnedDrawingParametric, ByVal NewParametric As AAdvacnedDrawingParametric)
        MyBase.OnSubParametricAdded(ParentParametric, NewParametric)
        ' Makes each newly added child pull its values from its assigned questions as soon as it
        ' is attached.
        NewParametric.SyncFromAssigned()
    End Sub
    ''' <summary>
    ''' The source panel list is assigned before the count. The NumberOfPanels setter then either
    ''' builds a fresh list, when this object had no panels, or grows or shrinks the assigned list
    ''' to match the source's count.
    ''' </summary>
    Public Overrides Sub CopyFromExisting(ByVal sourceObject As AAdvacnedDrawingParametric)
        MyBase.CopyFromExisting(sourceObject)

        Dim oSource As GarageDoorSectionParametric = TryCast(sourceObject, GarageDoorSectionParametric)
        If oSource IsNot Nothing Then
            Me._sectionNumber = oSource.SectionNumber
            If oSource.Panels IsNot Nothing Then Me.Panels = oSource.Panels
            Me.NumberOfPanels = oSource.NumberOfPanels
        End If
    End Sub
    ''' <summary>
    ''' Returns a blank section with one row and no panels.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New GarageDoorSectionParametric()
    End Function
End Class
