' Base for parametrics that decorate another parametric, which is handed to the constructor. Clone
' asks the derived class for a new instance tied to a given adorned parametric, then copies this
' object's state onto it. Draw order and data access are both taken from the adorned parametric,
' so it must be set whenever either is used.
Imports WeltaRia.Data

Public MustInherit Class AADPAdorner
    Inherits AAdvacnedDrawingParametric
    Implements IADPAdorner

    Private oAdorningADP As AAdvacnedDrawingParametric = Nothing

    Protected MustOverride Overloads Function GetClonedInstance(ByVal SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric

    Public Sub New(ByVal NewAdorningADP As AAdvacnedDrawingParametric)
        oAdorningADP = NewAdorningADP
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        oAdorningADP = Nothing
    End Sub

    Public ReadOnly Property AdorningADP() As AAdvacnedDrawingParametric Implements IADPAdorner.AdorningADP
        Get
            Return oAdorningADP
        End Get
    End Property

    Public Function Clone(ByVal SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric Implements IADPAdorner.Clone
        Dim oClone As AAdvacnedDrawingParametric = GetClonedInstance(SourceAdorningADP)
        If oClone IsNot Nothing Then
            oClone.CopyFromExisting(Me)
        End If
        Return oClone
    End Function

    Protected NotOverridable Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return GetClonedInstance(AdorningADP)
    End Function

    Public Overrides Property DrawOrder() As Integer
        Get
            ' The draw order is one above the adorned parametric's, so 5 becomes 6. At
            ' Integer.MaxValue the value is returned unchanged, because adding 1 would overflow.
            If AdorningADP.DrawOrder < Integer.MaxValue Then
                Return AdorningADP.DrawOrder + 1
            End If
            Return AdorningADP.DrawOrder
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Overrides Function GetDataAccess() As IDataAccess
        Dim oDataAccess As IDataAccess = MyBase.GetDataAccess()
        If oDataAccess Is Nothing Then
            oDataAccess = AdorningADP.GetDataAccess()
        End If
        Return oDataAccess
    End Function

End Class
