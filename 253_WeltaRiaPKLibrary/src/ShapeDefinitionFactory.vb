#Region " Shape Definition Factory "

''' <summary>
''' Creates the proper shape definition instances (drawment ) for use in the application
''' </summary>
Public Class ShapeDefinitionFactory

    Inherits AShapeDefinitionFactory

    ''' <summary>
    ''' All factory behaviour comes from AShapeDefinitionFactory; this class adds only a public
    ''' constructor.
    ''' </summary>
    Public Sub New()

    End Sub

End Class

#End Region
