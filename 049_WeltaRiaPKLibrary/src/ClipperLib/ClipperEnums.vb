' Declares the option codes for the ClipperLib clipping and offsetting types; every enum except
' EdgeSide is numbered implicitly from 0.
Namespace ClipperLib

    Public Enum ClipType
        ctIntersection
        ctUnion
        ctDifference
        ctXor
    End Enum

    Public Enum PolyType
        ptSubject
        ptClip
    End Enum

    Public Enum PolyFillType
        pftEvenOdd
        pftNonZero
        pftPositive
        pftNegative
    End Enum

    Friend Enum Direction
        dRightToLeft
        dLeftToRight
    End Enum

    Friend Enum EdgeSide
        ''' <summary>
        ''' The values 0 and 1 are written out here, but they match what implicit numbering would
        ''' give.
        ''' </summary>
        esLeft = 0
        esRight = 1
    End Enum

    Public Enum JoinType
        jtSquare
        jtRound
        jtMiter
    End Enum

    Public Enum EndType
        etClosedPolygon
        etClosedLine
        etOpenButt
        etOpenSquare
        etOpenRound
    End Enum



End Namespace
