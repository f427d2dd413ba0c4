Namespace PkGeometry
    ''' <summary>
    '''   Defines a 2d line edge with through points and 2d radius entity
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class ArcEdge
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
                ' Order is start, each through point in sequence, then end, so three through
                ' points give five points. ThroughPoints is read again on every enumeration.
                Yield Me.StartPoint
                For Each TPoint In Me.ThroughPoints
                    Yield TPoint
                Next
                Yield Me.EndPoint
            End Get
        End Property
#End Region

    End Class
End Namespace
