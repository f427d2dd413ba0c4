' Describes one panel to be drawn within a window: its sub-unit, hinge side, whether it operates,
' and its horizontal start and width. StartX and Width either hold fixed numbers or, through
' sentinel values, follow the linked sub-unit live. CompareTo orders panels left to right by
' StartX so that lists of them can be sorted.
Option Strict On


Public Class PanelDrawingSettings
    Implements IComparable

#Region " Local Variable Declarations "

    Private m_oPanel As AWindow
    Private m_eHingeSide As HingeSides
    Private m_bOperating As Boolean
    Private m_fStartX As Single
    Private m_fWidth As Single

#End Region

#Region "New Subs"

    Sub New()
        Me.PanelSubUnit = Nothing
        Me.HingeSide = HingeSides.NotSpecified
        Me.Operating = False
        Me.StartX = Nothing
        Me.Width = Nothing
    End Sub

    ''' <summary>
    ''' Only sash and moving-panel sub-units are linked. For those, Single.MinValue and -1 mark
    ''' StartX and Width as values to be read from the sub-unit on each get. Any other type leaves
    ''' no link and both values at 0.
    ''' </summary>
    Sub New(ByRef SourceSubUnit As AWindow)
        Me.New()
        Select Case SourceSubUnit.SubUnitType
            Case SubUnitTypes.Sash, SubUnitTypes.MovingPanel
                Me.m_oPanel = SourceSubUnit
                Me.m_fStartX = Single.MinValue
                Me.m_fWidth = -1
        End Select
    End Sub

    ''' <summary>
    ''' Splits the window evenly. A window 36 wide with PanelCount 3 gives Width 12, and PanelIndex
    ''' 1 then starts at 12, so index 0 is the leftmost panel starting at 0.
    ''' </summary>
    Sub New(ByRef SourceWindow As AWindow, ByVal PanelIndex As Integer, ByVal PanelCount As Integer)
        Me.New()
        m_fWidth = SourceWindow.Width / PanelCount
        m_fStartX = m_fWidth * PanelIndex
    End Sub

    ''' <summary>
    ''' Reads through the source's getters, so a sentinel is resolved to the sub-unit's current
    ''' value. The copy stores a fixed number that no longer follows the sub-unit.
    ''' </summary>
    Sub New(ByVal GenericPanel As PanelDrawingSettings)
        Me.PanelSubUnit = GenericPanel.PanelSubUnit
        Me.HingeSide = GenericPanel.HingeSide
        Me.Operating = GenericPanel.Operating
        Me.StartX = GenericPanel.StartX
        Me.Width = GenericPanel.Width
    End Sub

#End Region

#Region "Properties"

    Public Property PanelSubUnit() As AWindow
        Get
            Return m_oPanel
        End Get
        Set(ByVal Value As AWindow)
            m_oPanel = Value
        End Set
    End Property

    Public Property HingeSide() As HingeSides
        Get
            Return m_eHingeSide
        End Get
        Set(ByVal Value As HingeSides)
            m_eHingeSide = Value
        End Set
    End Property

    Public Property Operating() As Boolean
        Get
            Return m_bOperating
        End Get
        Set(ByVal Value As Boolean)
            m_bOperating = Value
        End Set
    End Property

    Public Property StartX() As Single
        Get
            If Me.PanelSubUnit IsNot Nothing Then
                If Me.m_fStartX = Single.MinValue Then Return Me.PanelSubUnit.StartX
            End If
            Return m_fStartX
        End Get
        Set(ByVal Value As Single)
            m_fStartX = Value
        End Set
    End Property

    Public Property Width() As Single
        Get
            If Me.PanelSubUnit IsNot Nothing Then
                If Me.m_fWidth = -1 Then Return Me.PanelSubUnit.Width
            End If
            Return m_fWidth
        End Get
        Set(ByVal Value As Single)
            m_fWidth = Value
        End Set
    End Property

#End Region

#Region "Sort Method"

    ''' <summary>
    ''' Orders ascending by resolved StartX, and equal starts give 0. The key must be a
    ''' PanelDrawingSettings, or the DirectCast throws.
    ''' </summary>
    Public Shadows Function CompareTo(ByVal key As Object) As Integer Implements System.IComparable.CompareTo

        Dim compareToPD As PanelDrawingSettings = DirectCast(key, PanelDrawingSettings)

        If Me.StartX > compareToPD.StartX Then Return 1
        If Me.StartX < compareToPD.StartX Then Return -1
        Return 0

    End Function
#End Region

End Class
