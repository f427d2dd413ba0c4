Namespace PkGeometry
    ''' <summary>
    '''   Defines a 2d line edge entity
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class LineEdge
        Inherits AEdge

#Region "Iterators"
        ''' <summary>
        '''   Return all points that describe the edge.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Iterator Property CalculatedPoints() As IEnumerable(Of ClipperLib.IntPoint)
            Get
                ' Always yields exactly two points, start then end. As an iterator it reads them
                ' on each enumeration, not when the property is fetched. ClipperLib IntPoint
                ' coordinates are integers.
                Yield Me.StartPoint
                Yield Me.EndPoint
            End Get
        End Property
#End Region

    End Class
End Namespace
