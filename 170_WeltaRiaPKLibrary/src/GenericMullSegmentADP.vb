Option Explicit On
Option Strict On

''' <summary>
''' Represents a segment of a segmented mull
''' </summary>
''' <remarks></remarks>
Public Class GenericMullSegmentADP
    Inherits AMullSegmentADP

End Class
