' Declares data-only nested types for the partial BillOfMaterials class: offset and pricing
' structures, grille settings grouped by position, and enums for bar parsing, radius bar type,
' dimension side and sort order.
Imports ZALDETIA.Debug.PK
Imports WeltaRia.PKLibrary.pk
Imports WeltaRia.PKLibrary.wrappers
Imports ZALDETIA.DataAccessInterface
Imports System.Math
Imports WeltaRia.PKLibrary.Attributes
Imports WeltaRia.PKLibrary.pk.Geometry2
Imports WeltaRia.PKLibrary.Utility

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Pairs each of the four sides with a Single offset and a String end work type, plus one
    ''' coping offset shared by all four sides.
    ''' </summary>
    Public Structure OffsetOrientation
        Dim Sill As Single
        Dim LeftSide As Single
        Dim RightSide As Single
        Dim Head As Single
        Dim SillEndWorkType As String
        Dim LeftSideEndWorkType As String
        Dim RightSideEndWorkType As String
        Dim HeadEndWorkType As String
        Dim Coping_Offset_4_Sides As Single
    End Structure

    Private Structure PTOSlabDefinition
        Dim Price As Single
        Dim Description As String
        Dim PTO_Code As String
        Dim options As String
    End Structure

    ''' <summary>
    ''' No values are given, so members number 0 through 4 in declaration order.
    ''' </summary>
    Public Enum ParseSettings
        ExtendVerticalThruHorizontal
        ExtendHorizontalThruVertical
        ExtendRadiusThruSpokes
        ParseBothHorzAndVertBars
        ParseNoBars
    End Enum

    ''' <summary>
    ''' NA is 0, so a field of this type that is never set reads as NA.
    ''' </summary>
    Public Enum RadiusGrilleBarBOMType
        NA = 0
        Radius = 1
        Scallop = 2
    End Enum

    Public Structure UnitsGrillesSettings
        Dim InteriorGrilles As GrilleBOMSettings
        Dim InternalGrilles As GrilleBOMSettings
        Dim ExteriorGrilles As GrilleBOMSettings
    End Structure

    Public Enum VerticalDimLocations
        Left
        Right
    End Enum

    ''' <summary>
    ''' Values are explicit and gapped at 0, 5 and 10.
    ''' </summary>
    Public Enum eSortOrder
        None = 0
        Ascending = 5
        descending = 10
    End Enum

End Class
