' Declares the contracts for shapes that expose ClipperLib integer point paths and for the scale
' and tolerances used with them, plus a bit-flag enum for quadrants and axes.
Namespace PkGeometry
    Public Interface IToIntPoints
        Function PolyPath() As IEnumerable(Of ClipperLib.IntPoint)
        ' Members its implementers implement.
        ReadOnly Property StartPoint() As ClipperLib.IntPoint
        ReadOnly Property EndPoint() As ClipperLib.IntPoint
    End Interface

    Public Interface IClipperScale
        ReadOnly Property ScaleFactor() As UInteger
        ReadOnly Property PointTolerance() As Double
        ReadOnly Property PointToleranceSquared() As Double
        ReadOnly Property AxisTolerance() As Double
    End Interface

    ''' <summary>
    ''' Single flags are powers of two, and the composites are their sums, such as TopQuadrants 10 =
    ''' I 2 + II 8. Values from 257 up are not single bits, so bitwise tests see None as
    ''' PositiveXAxis plus AllQuadrantArc.
    ''' </summary>
    <Flags()>
    Public Enum Quadrant As UShort
        NotSet = 0
        PositiveXAxis = 1
        I = 2
        PositiveYAxis = 4
        II = 8
        NegativeXAxis = 16
        III = 32
        NegativeYAxis = 64
        IV = 128
        AllQuadrantArc = 256
        AllQuadrants = 170
        TopQuadrants = 10
        LeftQuadrants = 40
        BottomQuadrants = 160
        RightQuadrants = 130
        XAxis = 17
        YAxis = 68
        AllAxes = 85
        FullCircle = 255
        ' Members the PK libraries name (appended).
        None = 257
        AllQudrants = 258
        North = 259
        West = 260
        South = 261
        East = 262
        First = 263
        Fifth = 264
        Third = 265
        Seventh = 266
        Second = 267
        Fourth = 268
        Sixth = 269
        Eighth = 270
    End Enum

End Namespace
