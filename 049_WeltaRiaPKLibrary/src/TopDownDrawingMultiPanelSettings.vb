' Holds the settings for a top-down multi-panel drawing, with every value preset, so a new object
' carries empty strings, zero counts, Standard stacking and two empty dictionaries.
Imports System.Collections.Generic
Imports WeltaRia.Interface
Imports ZALDETIA.CommonLibrary


Public Class TopDownDrawingMultiPanelSettings

    Public Sub New()

    End Sub

    Public Property LayerName As String = String.Empty
    Public Property Operation As String = String.Empty

    ''' <summary>
    ''' The backing field starts at Standard, so PanelStacking reads Standard until a caller sets
    ''' it.
    ''' </summary>
    Private m_ePanelStacking As PanelStacking = PanelStacking.Standard
    ''' <summary>
    ''' The panel stacking specified by the user.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PanelStacking() As PanelStacking
        Get
            Return m_ePanelStacking
        End Get
        Set(ByVal value As PanelStacking)
            m_ePanelStacking = value
        End Set
    End Property


    Private m_ePocketLocations As PocketLocations = PocketLocations.NotDefined

    ''' <summary>
    ''' Passing False makes the obsolete mark a compiler warning rather than an error, so existing
    ''' callers still build.
    ''' </summary>
    <Obsolete("This property is obsolete. It is not used in any standard logic.", False)>
    Public Property PocketLocations() As PocketLocations
        Get
            Return m_ePocketLocations
        End Get
        Set(value As PocketLocations)
            m_ePocketLocations = value
        End Set
    End Property

    Public Property OATrackLength As Single = 0

    Private m_fPocketLength As Single = 0

    <Obsolete("This property is obsolete. It is not used in any standard logic.", False)>
    Public Property PocketLength() As Single
        Get
            Return m_fPocketLength
        End Get
        Set(value As Single)
            m_fPocketLength = value
        End Set
    End Property

    ''' <summary>
    ''' TrackCount and PanelCount are Single, so they accept fractional values without rounding.
    ''' </summary>
    Public Property TrackCount As Single = 0

    Public Property PanelCount As Single = 0

    Private m_fPanelHeight As Single = 0

    <Obsolete("This property is obsolete. It is not used in any standard logic.", False)>
    Public Property PanelHeight() As Single
        Get
            Return m_fPanelHeight
        End Get
        Set(value As Single)
            m_fPanelHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Each instance gets its own dictionary from the auto-property initializer, and nothing here
    ''' restricts the format of the string keys.
    ''' </summary>
    Public Property PanelWidth As New Dictionary(Of String, Single)

    Public Property PanelOffsets As New Dictionary(Of String, Single)

End Class
