''' <summary>
''' Draws a frame shape that may carry a separate inside component. Drawing emits the frame's own
''' layers, then the inside component's layers when one is stored and valid. InsideComponent falls
''' back to the frame itself when none is stored, so its setter either replaces the stored component
''' or copies the value onto the frame. Clone builds a new frame and fills it through
''' CopyFromExisting.
''' </summary>
Public Class StandardFrameParametric
    Inherits GeneralShapeParametric

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal SourceWindow As AWindow)
        MyBase.New(SourceWindow)

    End Sub

#End Region

#Region "Members"

    Private oInsideFrameComponent As GeneralShapeParametric

#End Region

#Region "Functions"

    Public Overrides Function ValidForDrawing() As Boolean
        Return MyBase.ValidForDrawing()
    End Function

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        DrawMeLayers = MyBase.DrawMeLayers(oALLayers)

        ' The inside component is drawn with Nothing rather than the caller's list. If it is
        ' absent or invalid, only the frame's layers are returned.
        If Not IsNothing(oInsideFrameComponent) AndAlso oInsideFrameComponent.ValidForDrawing Then DrawMeLayers.AddRange(oInsideFrameComponent.DrawMeLayers(Nothing))

    End Function

#End Region

#Region "Extended Properties"

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.StandardFrame
        End Get
    End Property

    Public Overrides Overloads Property InsideComponent() As GeneralShapeParametric
        Get
            If Not IsNothing(oInsideFrameComponent) Then
                Return oInsideFrameComponent
            Else
                Return Me
            End If
        End Get
        Set(ByVal value As GeneralShapeParametric)
            ' The stored inside component is replaced when one already exists. Otherwise the value is
            ' copied onto the frame itself.
            If Not IsNothing(oInsideFrameComponent) Then
                oInsideFrameComponent = value
            Else
                CopyFromExisting(value)
            End If
        End Set
    End Property

    Public Property InsideFrameComponent() As GeneralShapeParametric
        Get
            Return oInsideFrameComponent
        End Get
        Set(ByVal value As GeneralShapeParametric)
            oInsideFrameComponent = value
            OnPropertyChanged("InsideFrameComponent")
        End Set
    End Property

    Public Overloads Sub CopyFromExisting(ByVal SourceObject As StandardFrameParametric)
        MyBase.CopyFromExisting(SourceObject)

        ' The reference is assigned, so the copy and its source share one inside component object.
        ' Going through the property also raises InsideFrameComponent's change notification.
        InsideFrameComponent = SourceObject.InsideFrameComponent

    End Sub

    ''' <summary>
    ''' Because this Shadows rather than overrides, a call through a base-typed reference reaches
    ''' the base Clone.
    ''' </summary>
    Public Shadows Function Clone() As StandardFrameParametric
        Clone = New StandardFrameParametric
        Clone.CopyFromExisting(Me)
    End Function

#End Region

End Class
