' Shared drawing constants: angle multiples of pi, the default clip delta, coordinate scale
' factors, and default line style, width and color.
Option Explicit On

Imports System.Drawing

Namespace PkGeometry
Public Module Constants
    ' Angles
    Public Const HalfPI As Double = Math.PI / 2
    Public Const PI As Double = Math.PI
    ''' <summary>
    ''' Without an As clause, this constant takes the Double type of its initializer.
    ''' </summary>
    Public Const OneAndHalfPI = 3 * Math.PI / 2
    Public Const TwoPI As Double = Math.PI * 2
    ' ClipperLib
    <Obsolete("Replaced by DefaultClipDelta", True)>
    Public Const DefaultClipToleranceDistance As Double = 1.415
    Public Const DefaultClipDelta = 1.415  ' One 300 dpi pixel = 1.415 mm
    ' Scale Factor
    Public Const ScaleFactorMetric As UInt32 = 64UI      ' Dpi = 90
    ''' <summary>
    ''' Equals 32 times ScaleFactorMetric (64 × 32 = 2048).
    ''' </summary>
    Public Const ScaleFactorDefault As UInt32 = 2048UI   ' Dpi = 3600 / 56 * 32
    ' Line Style
    Public Const DefaultLineStyle As Int16 = 0
    ' Line Width
    Public Const DefaultLineWidth As Single = 0
    ' Line Color
    Public ReadOnly DefaultLineColor As Color = Color.White
End Module
End Namespace
