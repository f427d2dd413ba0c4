Imports WeltaRia.CommonLibrary
#Region "--- class FrameGroup ---"

' Begin class FrameGroup
Public Class FrameGroup
#Region "private members, properties, and constructor"
    ''' <summary>
    ''' Groups the windows and mulls of one frame group. The constructor creates both lists, so
    ''' a new group starts with empty lists, not Nothing.
    ''' </summary>
    Private m_WIDList As WindowList
    Private m_MullList As MullList
    Private m_GroupType As MullTypes
    Private m_MullOptionType As String
    Private m_GroupName As String
    Private m_OuterSegments As ArrayList

    Private m_hWIDHash As Hashtable
    Private m_hMullHash As Hashtable

    ' List of Windows Assoicated with this Group
    Property WIDs() As WindowList
        Get
            ' The list is recreated if it was set to Nothing, so WIDs never returns Nothing.
            ' Mulls returns whatever was last assigned.
            If m_WIDList Is Nothing Then
                m_WIDList = New WindowList
            End If
            Return m_WIDList
        End Get
        Set(ByVal value As WindowList)
            m_WIDList = value
        End Set
    End Property

    ' List of Mulls within this Group 
    Property Mulls() As MullList
        Get
            Return m_MullList
        End Get
        Set(ByVal value As MullList)
            m_MullList = value
        End Set
    End Property

    ''' <summary>
    ''' Second-Level Group - Column, Row, CornerL, CornerR
    ''' </summary>
    Property SubGroupType() As MullTypes
        Get
            Return m_GroupType
        End Get
        Set(ByVal value As MullTypes)
            m_GroupType = value
        End Set
    End Property

    ''' <summary>
    ''' Optional Component of Subgroup class if divided by MullOption Type
    ''' </summary>
    Property MullOptionType() As String
        Get
            Return m_MullOptionType
        End Get
        Set(ByVal value As String)
            m_MullOptionType = value
        End Set
    End Property

    Property GroupName() As String
        Get
            Return m_GroupName
        End Get
        Set(ByVal value As String)
            m_GroupName = value
        End Set
    End Property

    Property OuterSegments() As ArrayList
        Get
            Return m_OuterSegments
        End Get
        Set(ByVal value As ArrayList)
            m_OuterSegments = value
        End Set
    End Property


    Public Sub New()

        m_hMullHash = New Hashtable
        m_hWIDHash = New Hashtable

        m_MullList = New MullList
        m_WIDList = New WindowList


    End Sub
#End Region
    ''' <summary>
    ''' Adds Mull to Collection and Sets Reference to Group Type
    ''' </summary>
    Public Sub AddMull(ByVal Key As WeltaRia.Mull)
        If Not IsNothing(Key) Then
            ' The list's Contains decides what counts as a duplicate, and a mull already in
            ' the group is not added twice.
            If Not m_MullList.Contains(Key) Then
                m_MullList.Add(Key)
            End If
            ' Group type follows the most recently added mull, so adding mulls of mixed types
            ' leaves the type of the last one.
            m_GroupType = Key.MullType
            ' The option type changes only when the mull has a selected option. Otherwise the
            ' earlier value is kept.
            If Not Key.SelectedMullOption Is Nothing Then
                m_MullOptionType = Key.SelectedMullOption.BackendName
            End If
        End If
    End Sub
    ''' <summary>
    ''' Addes Window to Collection
    ''' </summary>
    Public Sub AddWindow(ByVal Key As WeltaRia.AWindow)
        If Not IsNothing(Key) Then
            ' Nothing and windows already in the group are ignored, so adding the same window
            ' twice has no further effect.
            If m_WIDList.Contains(Key) Then
                Return
            Else
                m_WIDList.Add(Key)
            End If
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Returns the group's own list, so changes made through it show up in WIDs.
    ''' </summary>
    Public Function GetAssociatedWindows() As WindowList
        Return m_WIDList
    End Function

End Class
' End FrameGroup class

#End Region
#Region "--- class FrameGroupCollection ---"
' Begin class FrameGroupCollection
Public Class FrameGroupCollection
    Inherits CollectionBase
    ''' <summary>
    ''' Nothing is dropped without error. Duplicate groups are not checked.
    ''' </summary>
    Public Sub Add(ByVal aFrameGroup As FrameGroup)
        If Not IsNothing(aFrameGroup) Then
            Me.List.Add(aFrameGroup)
        End If
    End Sub
    Default Public Overridable ReadOnly Property Item(ByVal index As Integer) As FrameGroup
        Get
            Return CType(Me.List.Item(index), FrameGroup)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first group in insertion order whose windows contain SourceWindow, or
    ''' Nothing if none do. SourceWindow is never reassigned.
    ''' </summary>
    Public Function GetFrameGroupForWindow(ByRef SourceWindow As AWindow) As FrameGroup
        Dim fg As FrameGroup
        fg = Nothing
        For Each f As FrameGroup In Me
            If f.WIDs.Contains(SourceWindow) Then
                fg = f
                Exit For
            End If
        Next
        Return fg
    End Function

End Class
' End FrameGroupCollection class


#End Region
#Region "GenerateFrameGroupsParam class"
''' <summary>
''' Simple class to hold a window group and 0 or more mull types
''' </summary>
Public Class GenerateFrameGroupsParam
    ''' <summary>
    ''' A mull type list passed as Nothing is replaced by an empty list on first read of
    ''' SourceMullTypes. An empty list means all mull types.
    ''' </summary>
    Private m_oSourceWindowGroup As AWindowGroup
    Private m_alSourceMullTypes As List(Of MullTypes)
    ''' <summary>
    ''' String.Empty means no option filter, so all mulls are grouped.
    ''' </summary>
    Private m_sMullOptionType As String = String.Empty
    Private m_bGenerateOuterSegments As Boolean = False
    ''' <summary>
    ''' WindowGroup from which to generate frame/mull groups
    ''' </summary>
    Property SourceWindowGroup() As AWindowGroup
        Get
            Return m_oSourceWindowGroup
        End Get
        Set(ByVal value As AWindowGroup)
            m_oSourceWindowGroup = value
        End Set
    End Property
    ''' <summary>
    ''' List of MullTypes to be handled.  If list is empty, handle all MullTypes
    ''' </summary>
    Property SourceMullTypes() As List(Of MullTypes)
        Get
            If m_alSourceMullTypes Is Nothing Then
                m_alSourceMullTypes = New List(Of MullTypes)
            End If
            Return m_alSourceMullTypes
        End Get
        Set(ByVal value As List(Of MullTypes))
            m_alSourceMullTypes = value
        End Set
    End Property
    ''' <summary>
    ''' String defining a specific MullOptionType to be grouped.  If not set, all mulls will be grouped
    ''' </summary>
    Property MullOptionType() As String
        Get
            Return m_sMullOptionType
        End Get
        Set(ByVal value As String)
            m_sMullOptionType = value
        End Set
    End Property
    ''' <summary>
    ''' Tells facade method whether to generate outer segments
    ''' </summary>
    Property GenerateOuterSegments() As Boolean
        Get
            Return m_bGenerateOuterSegments
        End Get
        Set(ByVal value As Boolean)
            m_bGenerateOuterSegments = value
        End Set
    End Property

    ''' <summary>
    ''' Sets WindowGroup and MullTypes to be handled.  Blank list is allowed in the MullTypes list
    ''' and indicates all mull types should be included
    ''' </summary>
    Public Sub New(ByVal WindowGroup As AWindowGroup, ByVal MullTypes As List(Of MullTypes))
        m_oSourceWindowGroup = WindowGroup
        m_alSourceMullTypes = MullTypes
    End Sub
End Class
#End Region
