
''' <summary>
''' ADP that allows for both single and dual hung glazing conditions.  Also triggered on question answer whether the window is operating/fixed.
''' </summary>
''' <remarks></remarks>
Public Class SingleHungParametric
    Inherits AHungParametric

#Region "Fields"

    ''' <summary>
    ''' Backing field for Operation. It starts as Fixed, so a new instance reports a fixed window
    ''' until a question answer or a loaded value changes it.
    ''' </summary>
    Private oOperation As SingleHungOperations = SingleHungOperations.Fixed

#End Region

#Region "Properties"

    ''' <summary>
    ''' The setter raises the "Operation" change notification only when the value differs. Assigning
    ''' the current value again, as SyncFromAssignedQuestion and LoadCustomSerialization can do,
    ''' triggers nothing.
    ''' </summary>
    Public Property [Operation]() As SingleHungOperations
        Get
            Return oOperation
        End Get
        Set(ByVal value As SingleHungOperations)

            If oOperation <> value Then

                oOperation = value
                OnPropertyChanged("Operation")

            End If

        End Set
    End Property

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' The member names double as answer keys and backend names. SyncToAssignedQuestion looks
    ''' answers up by Operation.ToString and IsSyncRequiredForQuestion compares against it, so
    ''' renaming a member breaks the question binding. Serialization stores the integer value (Fixed
    ''' = 0, Operating = 1), so reordering the members changes what saved data loads as.
    ''' </summary>
    Enum SingleHungOperations
        Fixed
        Operating
    End Enum

#End Region

#Region "Methods"

    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        Dim RelatedQuestion As ParadigmPlus.Question

        Select Case AssignedType
            Case ADPAssignedItemTypes.Window

                ' Map the properties to questions in current window
                RelatedQuestion = AssignedWindow.QuestionGroups.FindQuestion("Operation / Venting")
                ' Binds Operation to the window's "Operation / Venting" question. Only window
                ' assignments get this binding, and a window without that question adds nothing,
                ' so Operation is then never synced from or to a question.
                If RelatedQuestion IsNot Nothing Then Me.PropertyToQuestion.Add("Operation", RelatedQuestion)

        End Select

    End Sub

    Protected Overrides Sub SyncToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncToAssignedQuestion(PropertyName, TargetQuestion)
        '*****
        Dim RelatedAnswer As Answer

        Select Case PropertyName

            Case "Operation"
                ' Set answer.
                RelatedAnswer = TargetQuestion.Answers(Operation.ToString)
                ' The answer is looked up by the enum name, for example "Operating". If the
                ' question has no answer under that key, its current answer is left unchanged.
                If RelatedAnswer IsNot Nothing Then TargetQuestion.CurrentAnswer = RelatedAnswer

        End Select
    End Sub

    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)
        '*****
        Select Case PropertyName

            Case "Operation"
                ' Only the backend name "Fixed" gives Fixed. Every other answer, including one not
                ' named "Operating", is read as Operating. The current answer's BackendName is
                ' read directly, so an answer must be selected when this runs.
                If TargetQuestion.CurrentAnswer.BackendName = "Fixed" Then
                    Me.Operation = SingleHungOperations.Fixed
                Else
                    Me.Operation = SingleHungOperations.Operating
                End If

        End Select
    End Sub

    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As ParadigmPlus.Question) As Boolean
        If MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion) Then Return True
        '*****
        Select Case PropertyName
            Case "Operation"
                ' A sync is needed when the selected answer's backend name differs from the enum
                ' name. For example, answer "Fixed" while Operation is Operating returns True.
                ' With no current answer the result is False.
                If TargetQuestion.CurrentAnswer IsNot Nothing AndAlso TargetQuestion.CurrentAnswer.BackendName <> Operation.ToString Then Return True

        End Select
        '*****
        Return False
    End Function

    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()
        '*****
        ' Make sure child ADPs has been created.
        If TopPortion Is Nothing Then

            ' Each portion is built only when it is missing, so repeated calls keep the existing
            ' portions and their settings. The upper portion is plain glass and the lower one a
            ' sash. Each gets its own offset settings and a name formed by prefixing "Upper " or
            ' "Lower " to its default sub-unit name, and listeners are told it was added.
            TopPortion = New GenericGlassParametric
            TopPortion.AssignedOffsetSettings = New OffsetSettings(1, 1, 1, 0)
            TopPortion.SubUnitCreationAttributes.SubUnitName = "Upper " + TopPortion.SubUnitCreationAttributes.SubUnitName
            OnSubParametricAdded(Me, TopPortion)

        End If

        If BottomPortion Is Nothing Then

            BottomPortion = New GenericSashParametric
            BottomPortion.AssignedOffsetSettings = New OffsetSettings(1, 1, 0, 1)
            BottomPortion.SubUnitCreationAttributes.SubUnitName = "Lower " + BottomPortion.SubUnitCreationAttributes.SubUnitName
            OnSubParametricAdded(Me, BottomPortion)

        End If
    End Sub

    ''' <summary>
    ''' Recalculates the base first, then drives the lower sash's sliding adorner from Operation:
    ''' Operating shows Up and Fixed shows no direction. BottomPortion must already exist, so
    ''' CreateChildADPs has to run before this. After the adorners are redrawn it raises
    ''' Recalculated, and it asks for the window to be synced only when syncing is enabled.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        '*****
        ' Creates operational adorner on bottom portion of the window.
        If Not BottomPortion.Adorners.ContainsKey("Operation") Then BottomPortion.Adorners.Add("Operation", New SlidingOperationAdorner(BottomPortion))

        ' Turn on lower panel operational adorner.
        Select Case Operation
            ' The adorner is stored under the key "Operation" and added only on the first
            ' recalculation. The casts assume that entry is a SlidingOperationAdorner.
            Case SingleHungOperations.Operating : DirectCast(BottomPortion.Adorners("Operation"), SlidingOperationAdorner).SlidingDirection = SlidingOperationAdorner.SlidingDirections.Up
            Case Else : DirectCast(BottomPortion.Adorners("Operation"), SlidingOperationAdorner).SlidingDirection = SlidingOperationAdorner.SlidingDirections.NotSpecified

        End Select

        ' Force child adornment redraw.
        BottomPortion.RecalculateAdorners()
        '*****
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when both the base check and the shape check pass; either failure gives
    ''' False.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate Then Return False
        If IsShapeValidToRecalculate() Then Return True
        Return False
    End Function

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        '*****
        Writer.WriteStartElement("Operation", Nothing)
        ' Writes the enum's integer rather than its name; for example, Operating is written as
        ' "1".
        Writer.WriteAttributeString(SerializationAttributeValue, CInt(Operation).ToString())
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Handles only the "Operation" node and passes every other node to the base, returning the
    ''' base's text (an empty string for "Operation"). An empty stored value leaves Operation
    ''' unchanged. A non-numeric value makes Integer.Parse throw.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim oStringBuilder As String = ""
        '*****
        Select Case SourceNode.Name

            Case "Operation"
                If FoundStandardValue.Length > 0 Then
                    Operation = CType(Integer.Parse(FoundStandardValue), SingleHungOperations)
                End If
            Case Else
                oStringBuilder &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select
        '*****
        Return oStringBuilder
    End Function

#End Region

End Class

''' <summary>
''' ADP that allows for both single and dual hung glazing conditions.  Also triggered on question answer whether the window is fixed or operates up and down.
''' </summary>
''' <remarks></remarks>
Public Class DoubleHungParametric
    Inherits AHungParametric

#Region "Fields"

    ''' <summary>
    ''' Starts as Fixed, the same as the single-hung class.
    ''' </summary>
    Private oOperation As DoubleHungOperations = DoubleHungOperations.Fixed

#End Region

#Region "Properties"

    Public Property [Operation]() As DoubleHungOperations
        Get
            Return oOperation
        End Get
        Set(ByVal value As DoubleHungOperations)

            If oOperation <> value Then

                oOperation = value
                OnPropertyChanged("Operation")

            End If

        End Set
    End Property

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' As in SingleHungParametric, the names are matched against answer keys and backend names. The
    ''' stored integers are Fixed 0, Operating 1, TopFixed 2 and BottomFixed 3, so the member order
    ''' is part of the saved format.
    ''' </summary>
    Enum DoubleHungOperations
        Fixed
        Operating
        TopFixed
        BottomFixed
    End Enum

#End Region

#Region "Methods"

    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        Dim RelatedQuestion As ParadigmPlus.Question

        Select Case AssignedType
            Case ADPAssignedItemTypes.Window

                ' Map the properties to questions in current window
                RelatedQuestion = AssignedWindow.QuestionGroups.FindQuestion("Operation / Venting")
                ' Same binding as the single-hung class. Without an "Operation / Venting" question
                ' on the window, Operation stays unsynced.
                If RelatedQuestion IsNot Nothing Then Me.PropertyToQuestion.Add("Operation", RelatedQuestion)

        End Select

    End Sub

    Protected Overrides Sub SyncToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncToAssignedQuestion(PropertyName, TargetQuestion)
        '*****
        Dim RelatedAnswer As Answer

        Select Case PropertyName

            Case "Operation"
                ' Set answer.
                RelatedAnswer = TargetQuestion.Answers(Operation.ToString)
                ' The answer is set through SetCurrentAnswerAndAnsweredBy, which records the
                ' drafter as the one who answered. If no answer carries the enum name, nothing
                ' changes.
                If RelatedAnswer IsNot Nothing Then TargetQuestion.SetCurrentAnswerAndAnsweredBy(RelatedAnswer, AnsweredBy.Drafter)

        End Select
    End Sub

    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)
        '*****
        Select Case PropertyName

            Case "Operation"
                ' "Fixed", "TopFixed" and "BottomFixed" map to the members of the same name. Every
                ' other answer becomes Operating.
                If TargetQuestion.CurrentAnswer.BackendName = "Fixed" Then
                    Me.Operation = DoubleHungOperations.Fixed
                ElseIf TargetQuestion.CurrentAnswer.BackendName = "TopFixed" Then
                    Me.Operation = DoubleHungOperations.TopFixed
                ElseIf TargetQuestion.CurrentAnswer.BackendName = "BottomFixed" Then
                    Me.Operation = DoubleHungOperations.BottomFixed
                Else
                    Me.Operation = DoubleHungOperations.Operating
                End If

        End Select
    End Sub

    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As ParadigmPlus.Question) As Boolean
        If MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion) Then Return True
        '*****
        Select Case PropertyName
            Case "Operation"
                ' For example, answer "TopFixed" while Operation is BottomFixed returns True. A
                ' matching name, or no selected answer, returns False.
                If TargetQuestion.CurrentAnswer IsNot Nothing AndAlso TargetQuestion.CurrentAnswer.BackendName <> Operation.ToString Then Return True

        End Select
        '*****
        Return False
    End Function

    Public Overrides Sub CreateChildADPs()
        MyBase.CreateChildADPs()
        '*****
        ' Make sure child ADPs has been created.
        If TopPortion Is Nothing Then

            ' Both portions are sashes with identical offset settings, unlike the single-hung
            ' glass top. Each is built only when missing, named with an "Upper " or "Lower "
            ' prefix and announced to listeners.
            TopPortion = New GenericSashParametric
            TopPortion.AssignedOffsetSettings = New OffsetSettings(1, 1, 1, 1)
            TopPortion.SubUnitCreationAttributes.SubUnitName = "Upper " + TopPortion.SubUnitCreationAttributes.SubUnitName
            OnSubParametricAdded(Me, TopPortion)

        End If

        If BottomPortion Is Nothing Then

            BottomPortion = New GenericSashParametric
            BottomPortion.AssignedOffsetSettings = New OffsetSettings(1, 1, 1, 1)
            BottomPortion.SubUnitCreationAttributes.SubUnitName = "Lower " + BottomPortion.SubUnitCreationAttributes.SubUnitName
            OnSubParametricAdded(Me, BottomPortion)

        End If
    End Sub

    ''' <summary>
    ''' Recalculates the base, then sets a sliding adorner on each portion from Operation. Both
    ''' TopPortion and BottomPortion must exist, so CreateChildADPs has to run first. Each adorner
    ''' is added once under "Operation" and redrawn right after its direction is set. Recalculated
    ''' is raised after both portions are done, and the window sync request follows only when
    ''' syncing is enabled.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        '*****
        ' Creates operational adorner on bottom portion of the window.
        If Not BottomPortion.Adorners.ContainsKey("Operation") Then BottomPortion.Adorners.Add("Operation", New SlidingOperationAdorner(BottomPortion))

        ' The user has selected its operable portion of the window.
        Select Case Operation
            ' The lower sash slides Up for Operating or TopFixed. Traced through both selects:
            ' TopFixed marks only the lower sash, BottomFixed marks only the upper one (Down),
            ' Operating marks both and Fixed marks neither.
            Case DoubleHungOperations.Operating, DoubleHungOperations.TopFixed : DirectCast(BottomPortion.Adorners("Operation"), SlidingOperationAdorner).SlidingDirection = SlidingOperationAdorner.SlidingDirections.Up
            Case Else : DirectCast(BottomPortion.Adorners("Operation"), SlidingOperationAdorner).SlidingDirection = SlidingOperationAdorner.SlidingDirections.NotSpecified

        End Select

        ' Force child adornment redraw.
        BottomPortion.RecalculateAdorners()
        '*****
        ' Creates operational adorner on top portion of the window.
        If Not TopPortion.Adorners.ContainsKey("Operation") Then TopPortion.Adorners.Add("Operation", New SlidingOperationAdorner(TopPortion))

        ' The user has selected its operable portion of the window.
        Select Case Operation
            Case DoubleHungOperations.Operating, DoubleHungOperations.BottomFixed : DirectCast(TopPortion.Adorners("Operation"), SlidingOperationAdorner).SlidingDirection = SlidingOperationAdorner.SlidingDirections.Down
            Case Else : DirectCast(TopPortion.Adorners("Operation"), SlidingOperationAdorner).SlidingDirection = SlidingOperationAdorner.SlidingDirections.NotSpecified

        End Select

        ' Force child adornment redraw.
        TopPortion.RecalculateAdorners()
        '*****
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        If SyncingEnabled Then
            OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If
    End Sub

    Public Overrides Function IsValidToRecalculate() As Boolean
        If Not MyBase.IsValidToRecalculate Then Return False
        If IsShapeValidToRecalculate() Then Return True
        Return False
    End Function

    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)
        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)
        '*****
        Writer.WriteStartElement("Operation", Nothing)
        Writer.WriteAttributeString(SerializationAttributeValue, CInt(Operation).ToString())
        Writer.WriteEndElement()
    End Sub

    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
        Dim oStringBuilder As String = ""
        '*****
        Select Case SourceNode.Name

            Case "Operation"
                If FoundStandardValue.Length > 0 Then
                    ' An empty value leaves Operation unchanged; a non-numeric one makes
                    ' Integer.Parse throw. Every other node goes to the base.
                    Operation = CType(Integer.Parse(FoundStandardValue), DoubleHungOperations)
                End If
            Case Else
                oStringBuilder &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select
        '*****
        Return oStringBuilder
    End Function
#End Region

End Class
