Imports WeltaRia.Interface
Imports ZALDETIA.WindowClassLibrary
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.RenderControl
Imports ZALDETIA.DataAccessInterface

''' <summary>
''' Represents an intermediate item in an EDS configuration
''' </summary>
''' <remarks></remarks>
Public Class EdsIntermediateItem
    Inherits AEdsAdp

    ''' <summary>
    ''' History is enabled so that SyncFromAssignedQuestion writes a log entry each time a
    ''' question overwrites the width.
    ''' </summary>
    Public Sub New()
        'Paradigm needs to keep a history of all parametric operations
        HistoryEnabled = True

        'Don't use window names for layer names.
        DrawingSettings.UseAssignedWindowNameForLayerName = False

    End Sub

#Region " Shape "

    ''' <summary>
    ''' Gets or sets the shape of the Entry Door Intermediate Item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Shape() As ExtendedShapes
        Get
            Return MyBase.Shape
        End Get
        Set(ByVal Value As ExtendedShapes)
            ' Only shapes listed in SupportedShapes are accepted. Any other value throws
            ' NotImplementedException and leaves the current shape unchanged.
            If IsShapeSupported(Value) = True Then MyBase.Shape = Value _
                Else Throw New NotImplementedException(String.Format("Entry Door System Intermediate Item does not support the {0} shape", Value))
        End Set
    End Property

    ''' <summary>
    ''' Returns a list of the shapes that are supported by the Entry Door System Intermediate Item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SupportedShapes() As ExtendedShapes()
        Get
            ' A new array is built on each call, so callers cannot change the supported list
            ' by editing the result. Rectangle is the only supported shape.
            Return New ExtendedShapes() {ExtendedShapes.Rectangle}
        End Get
    End Property

    ''' <summary>
    ''' Returns true if the specified shape is supported by the Entry Door System Intermediate Item component
    ''' </summary>
    ''' <param name="SourceShape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsShapeSupported(ByVal SourceShape As ExtendedShapes) As Boolean
        Return SupportedShapes.Contains(SourceShape)
    End Function

#End Region

#Region " Property <-> Question Sync "

    ''' <summary>
    ''' Enumerates the EdsIntermediateItem Sync data item keys
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure SyncKey

        ''' <summary>
        ''' Represents the intermediate item width Sync data item
        ''' </summary>
        ''' <remarks></remarks>
        Public Const IntermediateItemWidth As String = "Eds Intermediate Item Width"
    End Structure

    ''' <summary>
    ''' Overridden to add Sync item bindings
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ResetPropertyBindings()

        'Clear all bindings
        Me.PropertyToDimension.Clear()
        Me.PropertyToQuestion.Clear()
        Me.PropertyToOther.Clear()

        'Default the sync bindings to the standard questions on the window
        If Not Me.OnResettingPropertyBindings Then

            ' Bindings are added only when no reset is already in progress and a window is
            ' assigned. Otherwise all three maps stay empty after the clear.
            If Not Me.AssignedWindow Is Nothing Then
                'Add in the intermediate item width question
                Dim lquestion As WeltaRia.Question
                lquestion = FindStandardQuestion(AEdsAdp.StandardQuestion.IntermediateItemWidth, True)
                ' If the standard question is not found, the width stays unbound and no null
                ' entry is added.
                If Not lquestion Is Nothing Then Me.PropertyToQuestion.Add(SyncKey.IntermediateItemWidth, lquestion)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Overridden to compare the item properties with the assigned question values
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <param name="TargetQuestion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function IsSyncRequiredForQuestion(ByVal PropertyName As String, ByVal TargetQuestion As WeltaRia.Question) As Boolean

        Select Case PropertyName

            Case SyncKey.IntermediateItemWidth
                ' A sync is needed only when the width and the question differ by more than
                ' 0.001. For example, 36 against 36.0005 counts as equal. The question value
                ' is widened to Double before the comparison.
                Return Not GeneralMath.EqualWithinTolerance(Me.Width, CDbl(TargetQuestion.CurrentFloatValue), 0.001)

            Case Else
                Return MyBase.IsSyncRequiredForQuestion(PropertyName, TargetQuestion)

        End Select
    End Function

    ''' <summary>
    ''' Overridden to push assigned question values to the item properties
    ''' </summary>
    ''' <param name="PropertyName"></param>
    ''' <param name="TargetQuestion"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SyncFromAssignedQuestion(ByVal PropertyName As String, ByVal TargetQuestion As WeltaRia.Question)

        Select Case PropertyName

            Case SyncKey.IntermediateItemWidth
                If Me.HistoryEnabled Then
                    ' The log entry records the old width, so it must be built before the
                    ' width is overwritten below.
                    Me.AddPkLogEntry(Me.CreatePkLogSyncEntry(Me.GetType.Name.ToString, PropertyName, Me.Width.ToString, TargetQuestion.CurrentFloatValue.ToString, "SyncFromAssignedQuestion"))
                End If
                Me.Width = TargetQuestion.CurrentFloatValue

            Case Else
                MyBase.SyncFromAssignedQuestion(PropertyName, TargetQuestion)

        End Select

    End Sub

#End Region

#Region " Parametric Update Methods "

    ''' <summary>
    ''' Overridden to ensure Drawing is regenerated after a parametric change.
    ''' </summary>
    ''' <param name="RecalculationSource"></param>
    ''' <param name="LastRecalculationSource"></param>
    ''' <param name="RecalculationDirection"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        'Intermediate items contain no parametric interface, and do not regenerate drawing
        'components as a result of paradigm recalculate operatioons. We still need to 
        'perform all standard operations, particularly to allow parents containers to 
        'properly update
        Me.DrawParametric = False
        ' DrawParametric is cleared before the base call so the base recalculation does not
        ' regenerate drawing components. The base operations still run so parent containers
        ' can update.
        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'Push all question and property changes back to the parent ADP
        If Not ParentADP Is Nothing Then
            ' The push is skipped when the call came from the parent, which stops a
            ' parent-to-child-to-parent recalculation loop. This item is passed to the parent
            ' as the new source and the original source as the last one.
            If Not RecalculationDirection = PKLibrary.RecalculationDirections.FromParent Then

                'Force the parent to sync with the components
                ParentADP.Recalculate(Me, RecalculationSource, RecalculationDirections.FromChild)

            End If

        End If

        'Ensure the window is synced to the questions/properties on the component
        If SyncingEnabled Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)


    End Sub

#End Region

End Class
