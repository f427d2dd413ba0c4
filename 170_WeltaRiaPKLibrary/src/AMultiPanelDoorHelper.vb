''' <summary>
''' Base for multi-panel doors that declares Width and Depth as overridable sizes. The getters here
''' throw NotImplementedException, so door sizes come only from overrides such as the sums in
''' AStandardMultiPanelDoorHelper.
''' </summary>
Public MustInherit Class AMultiPanelDoorHelper
    Inherits AProductTypeHelper

#Region "Constructor"
#End Region
#Region "Local Private Variables (not exposed publicly)"
#End Region
#Region "Public Variables and Properties"

#End Region
#Region "Shared Functions"
#End Region
#Region "Overriden Virtual Properties and Functions"
    Public Overridable ReadOnly Property Width() As Single
        Get
            Throw New NotImplementedException
        End Get
    End Property
    Public Overridable ReadOnly Property Depth() As Single
        Get
            Throw New NotImplementedException
        End Get
    End Property
#End Region
End Class
