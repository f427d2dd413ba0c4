' Holds the settings for a bore-hole drawing. A drawing-level object carries a layer name and a
' list of panel settings. Each panel settings object adds a draw flag and its own list of BoreHole
' entries to the shared panel geometry. Each BoreHole gives a hole's centre offsets, diameter and
' colours. The list properties create an empty list on first read when their field is Nothing, so
' callers can add to them without a null check.
Option Strict On

Imports System.Collections.Generic

Public Class BoreHoleDrawingProperties
#Region " Local Variables "
    Private m_sLayerName As String 'layer name to place the drawing whether in model space or paper space
    Private m_lstPanelSettings As List(Of BoreHolePanelSettings) 'list of panels that will be drawn
#End Region

#Region " New Sub "
    Sub New()
        Me.LayerName = String.Empty
        Me.PanelSettings = New List(Of BoreHolePanelSettings)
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

    ''' <summary>
    ''' Reading never yields Nothing. If the field was cleared through the setter, the next read
    ''' puts a new empty list in its place rather than bringing the old one back.
    ''' </summary>
    Public Property PanelSettings() As List(Of BoreHolePanelSettings)
        Get
            If Me.m_lstPanelSettings Is Nothing Then Me.m_lstPanelSettings = New List(Of BoreHolePanelSettings)
            Return Me.m_lstPanelSettings
        End Get
        Set(ByVal Value As List(Of BoreHolePanelSettings))
            Me.m_lstPanelSettings = Value
        End Set
    End Property
#End Region


End Class


Public Class BoreHolePanelSettings : Inherits PanelDrawingSettings

#Region " Local Variable Declarations "

    Private m_bDrawBoreHoles As Boolean
    Private m_lstBoreHoles As List(Of BoreHole)

#End Region

#Region " New Subs "

    Public Sub New()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' The base constructor keeps the sub-unit only for sash or moving-panel types. SetDefaults
    ''' runs afterwards, so the bore-hole list always starts empty whatever the source.
    ''' </summary>
    Public Sub New(ByRef SourceSubUnit As AWindow)
        MyBase.New(SourceSubUnit)
        SetDefaults()
    End Sub

    Public Sub New(ByRef SourceWindow As AWindow, ByVal PanelIndex As Integer, ByVal PanelCount As Integer)
        MyBase.New(SourceWindow, PanelIndex, PanelCount)
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Copies the base fields through the source's getters, so StartX and Width are stored as the
    ''' numbers resolved at this moment and no longer follow later changes to the sub-unit.
    ''' Bore-hole fields are reset by SetDefaults rather than copied, even when the source is itself
    ''' a BoreHolePanelSettings.
    ''' </summary>
    Public Sub New(ByRef oPanelDrawSetting As PanelDrawingSettings)
        Me.HingeSide = oPanelDrawSetting.HingeSide
        Me.Operating = oPanelDrawSetting.Operating
        Me.PanelSubUnit = oPanelDrawSetting.PanelSubUnit
        Me.StartX = oPanelDrawSetting.StartX
        Me.Width = oPanelDrawSetting.Width
        SetDefaults()
    End Sub

#End Region

#Region " Properties "

    Public Property DrawBoreHoles() As Boolean
        Get
            Return m_bDrawBoreHoles
        End Get
        Set(ByVal Value As Boolean)
            m_bDrawBoreHoles = Value
        End Set
    End Property

    Public Property BoreHoles() As List(Of BoreHole)
        Get
            If Me.m_lstBoreHoles Is Nothing Then Me.m_lstBoreHoles = New List(Of BoreHole)
            Return m_lstBoreHoles
        End Get
        Set(ByVal Value As List(Of BoreHole))
            m_lstBoreHoles = Value
        End Set
    End Property
#End Region

#Region " Defaults "

    ''' <summary>
    ''' Runs last in every constructor, so each instance starts with drawing enabled and its own
    ''' empty hole list, replacing anything set before it ran.
    ''' </summary>
    Private Sub SetDefaults()
        Me.DrawBoreHoles = True
        Me.BoreHoles = New List(Of BoreHole)
    End Sub

#End Region

End Class

Public Class BoreHole
#Region " Local Variables "
    Private m_fLeftSideToCenterDistance As Single
    Private m_fSillToCenterDistance As Single
    Private m_fBoreDiameter As Single
    Private m_oFillColor As System.Drawing.Color
    Private m_oLineColor As System.Drawing.Color
#End Region

#Region " New Sub "
    Public Sub New()
        ' Nothing for a Single is 0, so a new hole sits at zero offsets with zero diameter until
        ' these are set. Both colours start as black.
        Me.LeftSideToCenterDistance = Nothing
        Me.SillToCenterDistance = Nothing
        Me.BoreDiameter = Nothing
        Me.FillColor = System.Drawing.Color.Black
        Me.LineColor = System.Drawing.Color.Black
    End Sub
#End Region

#Region " Properties "
    Public Property LeftSideToCenterDistance() As Single
        Get
            Return Me.m_fLeftSideToCenterDistance
        End Get
        Set(ByVal value As Single)
            Me.m_fLeftSideToCenterDistance = value
        End Set
    End Property

    Public Property SillToCenterDistance() As Single
        Get
            Return Me.m_fSillToCenterDistance
        End Get
        Set(ByVal value As Single)
            Me.m_fSillToCenterDistance = value
        End Set
    End Property

    Public Property BoreDiameter() As Single
        Get
            Return Me.m_fBoreDiameter
        End Get
        Set(ByVal value As Single)
            Me.m_fBoreDiameter = value
        End Set
    End Property

    Public Property FillColor() As System.Drawing.Color
        Get
            Return Me.m_oFillColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.m_oFillColor = value
        End Set
    End Property

    Public Property LineColor() As System.Drawing.Color
        Get
            Return Me.m_oLineColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.m_oLineColor = value
        End Set
    End Property
#End Region

End Class
