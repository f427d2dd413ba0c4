' Fills a drawing's parameter collection with glass offset values, one entry per frame edge. Each
' value is looked up through GetGlassOffsetValue from the window, the product type and a shared
' offset list. The default path logs a warning first and also adds a general side offset. The
' multi-panel path adds only head, left, right and sill entries, under the same key text.
#Region "Imports"

Imports System.Collections.Generic

#End Region

Partial Public Class NonCS_DrawingLogic
  Inherits VSAPKLibrary

#Region "Protected Member Data"

#End Region

#Region "Private Member Data"

  ''' <summary>
  ''' Fallback for a product type with no dedicated offset logic; the warning records which product
  ''' type fell through.
  ''' </summary>
  Private Sub GetDefaultGlassOffsetParameters(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation, ByRef lOffsetList As DrawingOffsetList)

    'If we got here there is no special logic for the product type; use the default
    StatusLogging.WriteSimpleLogMessage("<BeforeWindowDrawMe -> GetGlassOffsetParameters>  " & _
        "No special case for specified product type of """ & DrawingInfo.ProductType.ToString & _
        """, using default Glass offset list.", "", StatusErrorLevels.Warning)

    DrawingInfo.Parameters.Add("Glass Left Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.Left, lOffsetList))
    DrawingInfo.Parameters.Add("Glass Right Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.Right, lOffsetList))
    DrawingInfo.Parameters.Add("Glass Head Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.Header, lOffsetList))
    DrawingInfo.Parameters.Add("Glass Sill Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.Sill, lOffsetList))
    ' OffsetLocations.Default supplies a fifth, general side value beyond the four edges.
    DrawingInfo.Parameters.Add("Glass Side Offset", GetGlassOffsetValue(window, DrawingInfo.ProductType, OffsetLocations.Default, lOffsetList))

  End Sub

  Private Sub GetMultiPanelGlassOffsetParameters(ByVal window As AWindow, ByVal drawingInfo As DrawingInformation, ByRef lOffsetList As DrawingOffsetList)
    ' String.Format turns "Head" into "Glass Head Offset", so both paths produce the same four key
    ' names.
    drawingInfo.Parameters.Add(String.Format("Glass {0} Offset", "Head"), GetGlassOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Header, lOffsetList))
    drawingInfo.Parameters.Add(String.Format("Glass {0} Offset", "Left Side"), GetGlassOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Left, lOffsetList))
    drawingInfo.Parameters.Add(String.Format("Glass {0} Offset", "Right Side"), GetGlassOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Right, lOffsetList))
    drawingInfo.Parameters.Add(String.Format("Glass {0} Offset", "Sill"), GetGlassOffsetValue(window, drawingInfo.ProductType, OffsetLocations.Sill, lOffsetList))
  End Sub

#End Region

End Class
