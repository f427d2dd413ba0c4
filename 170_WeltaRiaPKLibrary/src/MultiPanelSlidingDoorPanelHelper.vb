''' <summary>
''' Sliding-door panel that creates its own pair of MultiPanelSlidingDoorPanelStileHelper stiles
''' when constructed, so the base Width and Depth have stiles to read. LeftStile, RightStile and
''' ParentDoor shadow the base members with narrower types; their getters convert the stored base
''' value. This SetParentDoor accepts only a sliding door.
''' </summary>
Public Class MultiPanelSlidingDoorPanelHelper
    Inherits AStandardMultiPanelDoorPanelHelper

#Region "Constructor"
    Public Sub New()
        Me.SetLeftStile(New MultiPanelSlidingDoorPanelStileHelper)
        Me.SetRightStile(New MultiPanelSlidingDoorPanelStileHelper)
    End Sub
#End Region
#Region "Local Private Variables (not exposed publicly)"
#End Region
#Region "Public Variables and Properties"
    Public Shadows ReadOnly Property LeftStile() As MultiPanelSlidingDoorPanelStileHelper
        Get
            Return MyBase.LeftStile
        End Get
    End Property
    Public Shadows ReadOnly Property RightStile() As MultiPanelSlidingDoorPanelStileHelper
        Get
            Return MyBase.RightStile
        End Get
    End Property

    Public Shadows ReadOnly Property ParentDoor() As MultiPanelSlidingDoorHelper
        Get
            Return MyBase.ParentDoor
        End Get
    End Property
    Protected Friend Shadows Sub SetParentDoor(ByVal SourceDoor As MultiPanelSlidingDoorHelper)
        MyBase.SetParentDoor(SourceDoor)
    End Sub
#End Region
#Region "Shared Functions"
#End Region
#Region "Overriden Virtual Properties and Functions"
#End Region
End Class
