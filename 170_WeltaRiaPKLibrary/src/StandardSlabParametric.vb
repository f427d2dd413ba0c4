' Slab variant of the general shape parametric that changes only the reported Type; validity and
' drawing defer to the base, and Clone and CopyFromExisting produce copies typed as this class.
#Region " Standard Slab Parametric "

Public Class StandardSlabParametric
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
            Return AdvancedDrawingParametricTypes.StandardSlab
        End Get
    End Property

#Region " Copy "

    ''' <summary>
    ''' The cast steers the call to the base-type overload; Shadows hides the inherited member, so
    ''' callers holding a base reference reach the base copy.
    ''' </summary>
    Public Shadows Sub CopyFromExisting(ByVal SourceObject As StandardSlabParametric)
        MyBase.CopyFromExisting(DirectCast(SourceObject, AAdvacnedDrawingParametric))
    End Sub

    Public Shadows Function Clone() As StandardSlabParametric
        Dim oSSP As New StandardSlabParametric
        oSSP.CopyFromExisting(Me)
        Return oSSP
    End Function

#End Region

End Class

#End Region
