' Holds the settings for a top-down drawing. At drawing level these are the layer, wall and frame
' thickness, offsets and placement, plus divider, image and per-panel settings. Each panel extends
' the shared panel geometry with a swing direction, a type and a thickness. Divider, image and
' panel-list settings are created on first read when unset. The panel list is sorted left to right
' by StartX on every read, so callers always see panels in drawing order.
Option Strict On

Imports System.Collections.Generic

Public Class TopDownDrawingPanelSettings : Inherits PanelDrawingSettings

#Region "Local Variable Declarations"

    Private m_SwingDirection As SwingDirections
    Private m_PanelType As PanelTypes
    Private m_PanelThickness As Single '0 = use default

#End Region

#Region "New Subs"

    ''' <summary>
    ''' The parameterless base constructor runs implicitly first. Each constructor then applies
    ''' SetDefaults, so swing, type and thickness always start at their defaults.
    ''' </summary>
    Public Sub New()
        SetDefaults()
    End Sub

    Public Sub New(ByRef SourceSubUnit As AWindow)
        MyBase.New(SourceSubUnit)
        SetDefaults()
    End Sub

    Public Sub New(ByRef SourceWindow As AWindow, ByVal PanelIndex As Integer, ByVal PanelCount As Integer)
        MyBase.New(SourceWindow, PanelIndex, PanelCount)
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Only the base panel fields are copied, with StartX and Width stored as resolved numbers. A
    ''' TopDownDrawingPanelSettings source still leaves this panel at InSwing, Primary and 0, not at
    ''' the source's own values.
    ''' </summary>
    Public Sub New(ByVal GenericPanel As PanelDrawingSettings)
        MyBase.New(GenericPanel)
        SetDefaults()
    End Sub

#End Region

#Region "Properties"

    Public Property SwingDirection() As SwingDirections
        Get
            Return m_SwingDirection
        End Get
        Set(ByVal Value As SwingDirections)
            m_SwingDirection = Value
        End Set
    End Property

    Public Property Type() As PanelTypes
        Get
            Return m_PanelType
        End Get
        Set(ByVal Value As PanelTypes)
            m_PanelType = Value
        End Set
    End Property

    Public Property Thickness() As Single
        Get
            Return m_PanelThickness
        End Get
        Set(ByVal Value As Single)
            m_PanelThickness = Value
        End Set
    End Property

#End Region

#Region "Defaults"

    ''' <summary>
    ''' Nothing for a Single is 0, which the field's comment treats as "use the default thickness".
    ''' </summary>
    Private Sub SetDefaults()
        Me.SwingDirection = SwingDirections.InSwing
        Me.Type = PanelTypes.Primary
        Me.Thickness = Nothing
    End Sub

#End Region

End Class

Public Class TopDownDrawingSettings

#Region " Local Variable Declarations "

    Private m_sLayerName As String
    Private m_fWallThickness As Single
    Private m_fFrameThickness As Single
    Private m_fXOffset As Single
    Private m_fYOffset As Single
    Private m_eDrawingLocation As TopDownDrawingLocations
    Private m_oDrawDividerSettings As TopDownDrawingDividerSettings
    Private m_lPanelSettings As List(Of TopDownDrawingPanelSettings) 'list of panels that will be drawn
    Private m_ImageSetting As TopDownDrawingImageSettings

#End Region

#Region "New Sub"

    ''' <summary>
    ''' WallThickness starts at 4, and frame thickness and both offsets start at 0. Divider, image
    ''' and panel settings are left Nothing here and built by their getters on first read.
    ''' </summary>
    Sub New()
        Me.LayerName = String.Empty
        Me.WallThickness = 4.0
        Me.FrameThickness = Nothing
        Me.XOffset = Nothing
        Me.YOffset = Nothing
        Me.DrawingLocation = TopDownDrawingLocations.Right
    End Sub

#End Region

#Region " Properties "

    Public Property LayerName() As String
        Get
            Return Me.m_sLayerName
        End Get
        Set(ByVal value As String)
            Me.m_sLayerName = value
        End Set
    End Property

    Public Property WallThickness() As Single
        Get
            Return Me.m_fWallThickness
        End Get
        Set(ByVal value As Single)
            Me.m_fWallThickness = value
        End Set
    End Property

    ''' <summary>
    ''' The default divider is drawn, has thickness 0 and uses a gray line. Setting Nothing brings
    ''' this default back on the next read.
    ''' </summary>
    Public Property DrawDividerSetting() As TopDownDrawingDividerSettings
        Get
            If Me.m_oDrawDividerSettings Is Nothing Then Me.m_oDrawDividerSettings = New TopDownDrawingDividerSettings(True, Nothing, System.Drawing.Color.Gray)
            Return Me.m_oDrawDividerSettings
        End Get
        Set(ByVal value As TopDownDrawingDividerSettings)
            Me.m_oDrawDividerSettings = value
        End Set
    End Property

    Public Property ImageSetting() As TopDownDrawingImageSettings
        Get
            If Me.m_ImageSetting Is Nothing Then Me.m_ImageSetting = New TopDownDrawingImageSettings
            Return Me.m_ImageSetting
        End Get
        Set(ByVal value As TopDownDrawingImageSettings)
            Me.m_ImageSetting = value
        End Set
    End Property

    ''' <summary>
    ''' Sorts the stored list in place on each read using PanelDrawingSettings.CompareTo, so panels
    ''' come back ordered by StartX. For example, panels starting at 24, 0 and 12 are returned as 0,
    ''' 12, 24. Indexes taken before a later add can shift on the next read. Panels with equal
    ''' StartX values may swap places, because List.Sort is not stable.
    ''' </summary>
    Public Property PanelSettings() As List(Of TopDownDrawingPanelSettings)
        Get
            If Me.m_lPanelSettings Is Nothing Then Me.m_lPanelSettings = New List(Of TopDownDrawingPanelSettings)
            Me.m_lPanelSettings.Sort()
            Return Me.m_lPanelSettings
        End Get
        Set(ByVal value As List(Of TopDownDrawingPanelSettings))
            Me.m_lPanelSettings = value
        End Set
    End Property

    Public Property FrameThickness() As Single
        Get
            Return Me.m_fFrameThickness
        End Get
        Set(ByVal value As Single)
            Me.m_fFrameThickness = value
        End Set
    End Property

    Public Property XOffset() As Single
        Get
            Return m_fXOffset
        End Get
        Set(ByVal value As Single)
            m_fXOffset = value
        End Set
    End Property

    Public Property YOffset() As Single
        Get
            Return m_fYOffset
        End Get
        Set(ByVal value As Single)
            m_fYOffset = value
        End Set
    End Property

    Public Property DrawingLocation() As TopDownDrawingLocations
        Get
            Return Me.m_eDrawingLocation
        End Get
        Set(ByVal value As TopDownDrawingLocations)
            Me.m_eDrawingLocation = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Chooses between an interior and an exterior image, each with its own name and size, based on
''' Location.
''' </summary>
Public Class TopDownDrawingImageSettings

    ''' <summary>
    ''' Both sizes default to 30 by 16, so Width and Height read 30 and 16 whichever Location is
    ''' chosen until one side is changed. The starting location is Exterior.
    ''' </summary>
    Sub New()
        Me.Location = DoorLocations.Exterior
        Me.InteriorImageName = String.Empty
        Me.ExteriorImageName = String.Empty
        Me.m_fInteriorWidth = 30
        Me.m_fInteriorHeight = 16
        Me.m_fExteriorWidth = 30
        Me.m_fExteriorHeight = 16
        Me.DrawIt = True
    End Sub

#Region "Local Variable Declarations"
    Private m_fWidth As Single
    Private m_fHeight As Single
    Private m_fXOffset As Single
    Private m_fYOffset As Single
    Private m_eLocation As DoorLocations
    Private m_sInteriorImageName As String
    Private m_sExteriorImageName As String
    Private m_bDrawIt As Boolean

    Private m_fInteriorWidth As Single
    Private m_fInteriorHeight As Single
    Private m_fExteriorWidth As Single
    Private m_fExteriorHeight As Single
#End Region

#Region "Properties"

#Region "Width and Height"

    ''' <summary>
    ''' Exterior uses the exterior size, and every other DoorLocations value falls to the interior
    ''' size.
    ''' </summary>
    Public ReadOnly Property Width() As Single
        Get
            Select Case Me.Location
                Case DoorLocations.Exterior
                    Return ExteriorWidth()
                Case Else
                    Return InteriorWidth()
            End Select
        End Get
    End Property

    Public ReadOnly Property Height() As Single
        Get
            Select Case Me.Location
                Case DoorLocations.Exterior
                    Return ExteriorHeight()
                Case Else
                    Return InteriorHeight()
            End Select
        End Get
    End Property

    Public Property InteriorWidth() As Single
        Get
            Return m_fInteriorWidth
        End Get
        Set(ByVal Value As Single)
            m_fInteriorWidth = Value
        End Set
    End Property

    Public Property InteriorHeight() As Single
        Get
            Return m_fInteriorHeight
        End Get
        Set(ByVal Value As Single)
            m_fInteriorHeight = Value
        End Set
    End Property

    Public Property ExteriorWidth() As Single
        Get
            Return m_fExteriorWidth
        End Get
        Set(ByVal Value As Single)
            m_fExteriorWidth = Value
        End Set
    End Property

    Public Property ExteriorHeight() As Single
        Get
            Return m_fExteriorHeight
        End Get
        Set(ByVal Value As Single)
            m_fExteriorHeight = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' StartX and StartY are the image's offsets. They are stored in m_fXOffset and m_fYOffset and
    ''' left at 0 by the constructor.
    ''' </summary>
    Public Property StartX() As Single
        Get
            Return m_fXOffset
        End Get
        Set(ByVal Value As Single)
            m_fXOffset = Value
        End Set
    End Property

    Public Property StartY() As Single
        Get
            Return m_fYOffset
        End Get
        Set(ByVal Value As Single)
            m_fYOffset = Value
        End Set
    End Property

    Public Property Location() As DoorLocations
        Get
            Return m_eLocation
        End Get
        Set(ByVal Value As DoorLocations)
            m_eLocation = Value
        End Set
    End Property

    Public Property InteriorImageName() As String
        Get
            Return m_sInteriorImageName
        End Get
        Set(ByVal Value As String)
            m_sInteriorImageName = Value
        End Set
    End Property

    Public Property ExteriorImageName() As String
        Get
            Return m_sExteriorImageName
        End Get
        Set(ByVal Value As String)
            m_sExteriorImageName = Value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same rule as Width and Height: Exterior picks the exterior name, and any other
    ''' location picks the interior one.
    ''' </summary>
    Public ReadOnly Property ImageName() As String
        Get
            Select Case Me.Location
                Case DoorLocations.Exterior
                    Return ExteriorImageName
                Case Else
                    Return InteriorImageName
            End Select
        End Get
    End Property

    Public Property DrawIt() As Boolean
        Get
            Return m_bDrawIt
        End Get
        Set(ByVal Value As Boolean)
            m_bDrawIt = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Holds public fields with no checks. The parameterless constructor leaves DrawIt False, Thickness
''' 0 and LineColor at the default Color value.
''' </summary>
Public Class TopDownDrawingDividerSettings
    Public DrawIt As Boolean
    Public Thickness As Single
    Public LineColor As System.Drawing.Color

    Sub New()
    End Sub

    Sub New(ByVal draw As Boolean, ByVal lineThickness As Single, ByVal color As System.Drawing.Color)
        Me.New()
        Me.DrawIt = draw
        Me.Thickness = lineThickness
        Me.LineColor = color
    End Sub
End Class
