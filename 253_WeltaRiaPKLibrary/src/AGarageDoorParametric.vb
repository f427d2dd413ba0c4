' Base class for garage-door drawing parametrics laid out as a grid. It binds image path, image
' offset, colour matrix and fill colour to text questions in the window's "Garage Door Questions"
' group, choosing the image question names by Type. It syncs those values in both directions and
' logs each change when history is enabled. Drawing builds an offset shape that copies this
' object's drawing settings, resolves its image path and appends the adorners. Shape
' auto-calculation is turned off for the door and every grid cell, and height and fixed-reference
' dimensions are locked.
Imports System.Drawing

Public MustInherit Class AGarageDoorParametric
    Inherits AADPGridManager

    '********NOTE:  TEMPORARY KEY FO VB BUG 626***********
    Public Const ImageKey As String = "Image"
    ''' <summary>
    ''' These keys are stored in PropertyToQuestion by ResetPropertyBindings and then matched in the
    ''' sync methods, so the values must stay identical across all of them.
    ''' </summary>
    Public Const ImageOffsetKey As String = "ImageOffset"
    Public Const ImageColorMatrixKey As String = "ImageColorMatrixKey"
    Public Const FillColorKey As String = "FillColor"
    ''' <summary>
    ''' Created lazily by ImageOffsetSettings. Setting the property to Nothing makes the next read
    ''' return a fresh default instance.
    ''' </summary>
    Private _imageOffsetSettings As OffsetSettings
    ''' <summary>
    ''' Filled once in the constructor from the data access layer. It stays Nothing when no data
    ''' access is available.
    ''' </summary>
    Private _imagesRelativePath As String = Nothing

    Public Property ImageOffsetSettings() As OffsetSettings
        Get
            If _imageOffsetSettings Is Nothing Then
                _imageOffsetSettings = New OffsetSettings()
            End If
            Return _imageOffsetSettings
        End Get
        Set(ByVal value As OffsetSettings)
            _imageOffsetSettings = value
        End Set
    End Property

    Public ReadOnly Property ImageRelativePath() As String
        Get
            Return _imagesRelativePath
        End Get
    End Property

    ''' <summary>
    ''' Placeholder {0} receives the question's backend name and {1} the required question type,
    ''' rendered by its enum name (for example "Text").
    ''' </summary>
    Protected Const MessageQuestionTypeFormat As String = """{0}"" question needs to be {1} question type."
    Protected Const MessageQuestionRequiredFormat As String = "Garage door requires a ""{0}"" {1}. This is defined by PK2 constant ""{2}"""

    ''' <summary>
    ''' The shape is fixed as a rectangle with auto-calculation off. Image drawing and the region
    ''' fill override start on; DrawMeLayers can still turn the fill override off for an empty
    ''' colour.
    ''' </summary>
    Public Sub New()
        Me.AutoCalculateShape = False
        Me.Shape = ExtendedShapes.Rectangle
        Me.DrawingSettings.PrimesColor = NonCS_CommonConstants.GarageDoorLineDefaultColor
        Me.DrawingSettings.DrawImage = True
        Me.DrawingSettings.OverrideRegionFillColor = True
        Dim da As WeltaRia.Data.IDataAccess = GetDataAccess()
        If Not da Is Nothing Then
            _imagesRelativePath = da.ConfiguratorImagesRelativePath
        End If

    End Sub

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oGridLayers As New System.Collections.ArrayList
        Dim adp As AAdvacnedDrawingParametric
        adp = GenerateOffsetShape(ImageOffsetSettings)
        adp.DrawingSettings.CopyFromExisting(Me.DrawingSettings)
        PrefixImagePath(adp, Me.Type)
        ' The fill override survives only if it was on and the fill colour's ARGB differs from
        ' Color.Empty's. An unset RegionFillColor therefore draws without an override.
        adp.DrawingSettings.OverrideRegionFillColor = adp.DrawingSettings.OverrideRegionFillColor AndAlso adp.DrawingSettings.RegionFillColor.ToArgb <> Color.Empty.ToArgb
        ' The shape's layers are added first and the adorners after them, so adorners come later
        ' in the returned list.
        oGridLayers.AddRange(adp.DrawMeLayers(Nothing))
        oGridLayers.AddRange(Me.DrawAdorners)
        Return oGridLayers
    End Function

    Private Sub PrefixImagePath(ByVal adp As AAdvacnedDrawingParametric, ByVal adpType As AdvancedDrawingParametricTypes)
        Dim imagesRelativePath As String = Nothing
        Select Case adpType
            Case AdvancedDrawingParametricTypes.GarageDoorSection
                If Not String.IsNullOrEmpty(imagesRelativePath) Then
                    imagesRelativePath = Nothing
                End If
            Case AdvancedDrawingParametricTypes.GarageDoorPanel
                If Not String.IsNullOrEmpty(imagesRelativePath) Then
                    imagesRelativePath = Nothing
                End If
        End Select
        If imagesRelativePath Is Nothing Then
            imagesRelativePath = String.Empty
        End If
        ' The copied image path is rewritten through SharedLibrary.FormatImageFileString together
        ' with ImageRelativePath, the configurator image folder read at construction.
        adp.DrawingSettings.ImagePath = SharedLibrary.FormatImageFileString(System.IO.Path.Combine(imagesRelativePath, adp.DrawingSettings.ImagePath), Me.ImageRelativePath)
    End Sub

    ''' <summary>
    ''' The base rebuilds Cells before this runs. Auto-calculation is then switched off on every
    ''' cell across both array dimensions, including newly created ones.
    ''' </summary>
    Protected Overrides Sub OnRowCountChanged()
        MyBase.OnRowCountChanged()
        '*****
        For i As Integer = 0 To Me.Cells.GetUpperBound(0)
            For j As Integer = 0 To Me.Cells.GetUpperBound(1)
                Me.Cells(i, j).AutoCalculateShape = False
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same reset as for a row change, so cells added by a column change also keep manual shapes.
    ''' </summary>
    Protected Overrides Sub OnColumnCountChanged()
        MyBase.OnColumnCountChanged()
        '*****
        For i As Integer = 0 To Me.Cells.GetUpperBound(0)
            For j As Integer = 0 To Me.Cells.GetUpperBound(1)
                Me.Cells(i, j).AutoCalculateShape = False
            Next
        Next

    End Sub

    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()

        If Not Me.AssignedWindow Is Nothing Then

            ' Without an assigned window or this group, no bindings are added.
            Dim qg As WeltaRia.QuestionGroup = Me.AssignedWindow.QuestionGroups.Item("Garage Door Questions")

            If Not qg Is Nothing Then

                Dim imageQuestionBackEndName As String = String.Empty
                Dim imageOffsetQuestionBackEndName As String = String.Empty
                Dim imageColorMatrixQuestionBackEndName As String = String.Empty

                ' Only the three garage-door types choose question names. Any other type leaves
                ' all three names as empty strings.
                Select Case Me.Type

                    Case AdvancedDrawingParametricTypes.GarageDoor

                        imageQuestionBackEndName = BackEndNames.Questions.GarageDoorImageBackEndName
                        imageOffsetQuestionBackEndName = BackEndNames.Questions.GarageDoorImageOffsetBackEndName
                        imageColorMatrixQuestionBackEndName = BackEndNames.Questions.GarageDoorImageColorMatrixBackEndName

                    Case AdvancedDrawingParametricTypes.GarageDoorSection

                        imageQuestionBackEndName = BackEndNames.Questions.GarageDoorSectionImageBackEndName
                        imageOffsetQuestionBackEndName = BackEndNames.Questions.GarageDoorSectionImageOffsetBackEndName
                        imageColorMatrixQuestionBackEndName = BackEndNames.Questions.GarageDoorSectionImageColorMatrixBackEndName

                    Case AdvancedDrawingParametricTypes.GarageDoorPanel

                        imageQuestionBackEndName = BackEndNames.Questions.GarageDoorPanelImageBackEndName
                        imageOffsetQuestionBackEndName = BackEndNames.Questions.GarageDoorPanelImageOffsetBackEndName
                        imageColorMatrixQuestionBackEndName = BackEndNames.Questions.GarageDoorPanelImageColorMatrixBackEndName

                End Select

                Dim boundQuestion As Question

                boundQuestion = qg.Questions(imageQuestionBackEndName)
                If Not boundQuestion Is Nothing Then
                    ' Each found question must be a Text question, otherwise binding stops with an
                    ' InvalidOperationException. A missing question is skipped.
                    If boundQuestion.QuestionType <> QuestionTypes.Text Then
                        Throw New System.InvalidOperationException(String.Format(MessageQuestionTypeFormat, imageQuestionBackEndName, QuestionTypes.Text))
                    End If
                    Me.PropertyToQuestion.Add(ImageKey, boundQuestion)
                End If

                boundQuestion = qg.Questions(imageOffsetQuestionBackEndName)
                If Not boundQuestion Is Nothing Then
                    If boundQuestion.QuestionType <> QuestionTypes.Text Then
                        Throw New System.InvalidOperationException(String.Format(MessageQuestionTypeFormat, imageOffsetQuestionBackEndName, QuestionTypes.Text))
                    End If
                    Me.PropertyToQuestion.Add(ImageOffsetKey, boundQuestion)
                End If

                boundQuestion = qg.Questions(imageColorMatrixQuestionBackEndName)
                If Not boundQuestion Is Nothing Then
                    If boundQuestion.QuestionType <> QuestionTypes.Text Then
                        Throw New System.InvalidOperationException(String.Format(MessageQuestionTypeFormat, imageColorMatrixQuestionBackEndName, QuestionTypes.Text))
                    End If
                    Me.PropertyToQuestion.Add(ImageColorMatrixKey, boundQuestion)
                End If

                ' The fill colour binds to the same panel fill question whatever the Type is.
                boundQuestion = qg.Questions(BackEndNames.Questions.GarageDoorPanelFilColorBackEndName)
                If Not boundQuestion Is Nothing Then
                    If boundQuestion.QuestionType <> QuestionTypes.Text Then
                        Throw New System.InvalidOperationException(String.Format(MessageQuestionTypeFormat, BackEndNames.Questions.GarageDoorPanelFilColorBackEndName, QuestionTypes.Text))
                    End If
                    Me.PropertyToQuestion.Add(FillColorKey, boundQuestion)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' When the base needs no sync, each key compares the local value with the question's string:
    ''' image path and colour matrix as text, offset after parsing, and fill colour by ARGB. Fill
    ''' colours that name the same ARGB value therefore count as equal. Unknown property names
    ''' return False.
    ''' </summary>
    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question) As Boolean
        If MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion) Then
            Return True
        Else
            Dim cr As Color
            Select Case PropertyName
                'check for pk1 descprancies 
                Case ImageKey
                    Return Not Me.DrawingSettings.ImagePath.Equals(TargetQuestion.CurrentStringValue)
                Case ImageOffsetKey
                    Return Me.ImageOffsetSettings <> OffsetSettings.Parse(TargetQuestion.CurrentStringValue)
                Case ImageColorMatrixKey
                    Return Me.DrawingSettings.ColorMatrix <> TargetQuestion.CurrentStringValue
                Case FillColorKey
                    cr = DorroTo.RenderControl.Primes.MyUtility.ConvertStringToColor(TargetQuestion.CurrentStringValue)
                    Return Me.DrawingSettings.RegionFillColor.ToArgb <> cr.ToArgb
            End Select
        End If

        Return False
    End Function

    ''' <summary>
    ''' Each case logs the old local value and the incoming question string before overwriting, but
    ''' only when history is enabled. The offset is parsed and the fill colour converted from the
    ''' string.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)

        MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)
        '****
        Select Case PropertyName
            Case ImageKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, Me.DrawingSettings.ImagePath, TargetQuestion.CurrentStringValue.ToString, "SyncFromAssignedQuestion"))
                End If
                Me.DrawingSettings.ImagePath = TargetQuestion.CurrentStringValue
            Case ImageOffsetKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, Me.ImageOffsetSettings.ToString, TargetQuestion.CurrentStringValue.ToString, "SyncFromAssignedQuestion"))
                End If
                Me.ImageOffsetSettings = OffsetSettings.Parse(TargetQuestion.CurrentStringValue)
            Case ImageColorMatrixKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, Me.DrawingSettings.ColorMatrix, TargetQuestion.CurrentStringValue.ToString, "SyncFromAssignedQuestion"))
                End If
                Me.DrawingSettings.ColorMatrix = TargetQuestion.CurrentStringValue
            Case FillColorKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name.ToString, PropertyName, Me.DrawingSettings.RegionFillColor.ToString, TargetQuestion.CurrentStringValue, "SyncFromAssignedQuestion"))
                End If
                Me.DrawingSettings.RegionFillColor = DorroTo.RenderControl.Primes.MyUtility.ConvertStringToColor(TargetQuestion.CurrentStringValue)
        End Select
    End Sub

    ''' <summary>
    ''' Writes local values back as strings, recording the drafter as the one who answered. The log
    ''' entry lists the question's old value first and the new local value second.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As Question)
        MyBase.SyncToAssignedQuestion(PropertyName, TargetQuestion)
        '****
        Select Case PropertyName
            Case ImageKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, TargetQuestion.CurrentStringValue, Me.DrawingSettings.ImagePath, "SyncToAssignedQuestion"))
                End If
                TargetQuestion.SetCurrentStringValueAndAnsweredBy(Me.DrawingSettings.ImagePath, AnsweredBy.Drafter)
            Case ImageOffsetKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, TargetQuestion.CurrentStringValue, Me.ImageOffsetSettings.ToString, "SyncToAssignedQuestion"))
                End If
                TargetQuestion.SetCurrentStringValueAndAnsweredBy(Me.ImageOffsetSettings.ToString, AnsweredBy.Drafter)
            Case ImageColorMatrixKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, TargetQuestion.CurrentStringValue, Me.DrawingSettings.ColorMatrix, "SyncToAssignedQuestion"))
                End If
                TargetQuestion.SetCurrentStringValueAndAnsweredBy(Me.DrawingSettings.ColorMatrix, AnsweredBy.Drafter)
            Case FillColorKey
                If HistoryEnabled Then
                    Me.AddPkLogEntry(CreatePkLogSyncEntry(Me.GetType().Name, PropertyName, TargetQuestion.CurrentStringValue, Me.DrawingSettings.RegionFillColor.ToString, "SyncToAssignedQuestion"))
                End If
                ' The colour is written with Color.ToString. Reading it back goes through
                ' ConvertStringToColor in the other direction.
                TargetQuestion.SetCurrentStringValueAndAnsweredBy(Me.DrawingSettings.RegionFillColor.ToString, AnsweredBy.Drafter)

        End Select

    End Sub

    ''' <summary>
    ''' After the base filter, height and fixed-reference dimensions are locked; all other
    ''' measurement kinds are left as the base set them.
    ''' </summary>
    Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As WeltaRia.Dimension)

        MyBase.FilterAssignedDimension(SourceDimension)

        Select Case SourceDimension.MeasurementKind
            Case WeltaRia.MeasurementTypes.Height, WeltaRia.MeasurementTypes.FixedReference
                SourceDimension.Locked = True
        End Select

    End Sub


End Class
