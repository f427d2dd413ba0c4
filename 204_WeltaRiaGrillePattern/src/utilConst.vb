' The angle constants the pattern's arcs are measured with (radians): declared nowhere else,
' written from their callers in GP15.22.vb.
Friend NotInheritable Class utilConst
    Friend Const PI As Double = Math.PI
    Friend Const PI2 As Double = 2 * Math.PI
    Friend Const degree1 As Double = Math.PI / 180
End Class
