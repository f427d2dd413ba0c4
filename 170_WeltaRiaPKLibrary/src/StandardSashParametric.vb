' Sash variant of the general shape parametric that changes only the reported Type; validity and
' drawing pass straight to the base, and Clone and CopyFromExisting give copies typed as this
' class.
Imports DorroTo.RenderControl

#Region " Standard Sash Parametric "

Public Class StandardSashParametric
    Inherits GeneralShapeParametric

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal SourceWindow As WeltaRia.AWindow)
        MyBase.New(SourceWindow)
    End Sub

    Public Overrides Function ValidForDrawing() As Boolean
        Return MyBase.ValidForDrawing()
    End Function

    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Return MyBase.DrawMeLayers(oALLayers)
    End Function

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.StandardSash
        End Get
    End Property

#Region " Copy "

    ''' <summary>
    ''' The cast picks the base-type overload; declared Shadows, so it hides the base members of the
    ''' same name instead of overriding them.
    ''' </summary>
    Public Shadows Sub CopyFromExisting(ByVal SourceObject As StandardSashParametric)
        MyBase.CopyFromExisting(DirectCast(SourceObject, AAdvacnedDrawingParametric))
    End Sub

    ''' <summary>
    ''' A call made through a base-type reference runs the base Clone, not this one.
    ''' </summary>
    Public Shadows Function Clone() As StandardSashParametric
        Dim oSSP As New StandardSashParametric
        oSSP.CopyFromExisting(Me)
        Return oSSP
    End Function

#End Region

End Class

#End Region
