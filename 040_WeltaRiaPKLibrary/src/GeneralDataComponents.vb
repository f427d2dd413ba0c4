#Region " PK Library "

Public Structure PKLibraryDetails

    Public ID As Integer
    Public Name As String

    Public Sub New(ByVal NewID As Integer, ByVal NewName As String)
        ID = NewID
        Name = NewName
    End Sub

End Structure

#End Region


#Region " Brick MOD"

''' <summary>
''' Options For Drop in descriptions , it handles the description to appear
''' on BOM.
''' </summary>
Public Enum Desc_Sort

    ''' <summary>
    ''' PerUnit is the zero value, so an unassigned Desc_Sort means PerUnit.
    ''' </summary>
    PerUnit
    PerGlass

End Enum

''' <summary>
''' Options For round and arch grid drop in ,handles the part to be deleted from glass list 
''' </summary>
Public Enum DuplicateRemovalMethod

    Remove_All_Duplicates
    Remove_Duplicate_Groups

End Enum

''' <summary>
''' Types of Additional Detail code holds in the PK Library
''' </summary>
Public Enum AdditionalDetailTypes
    Frame
    Daylight_Opening
    Interlock
    None
End Enum

''' <summary>
''' Locations of daylight opening X offset.
''' </summary>
Public Enum Location
    Full
    Left
    Right
    Center
    Left_Center
    Right_Center
    Top
    Bottom
End Enum

''' <summary>
''' Parts that deal with the calculations.
''' </summary>
Public Enum DrawingProportionTypes
    Bottom_Frame_Proportion
    Left_Frame_Proportion
    Flanker_Frame_Proportion
End Enum


#End Region

#Region " V3.0 "

''' <summary>
''' A structure that holds references. Copying it copies the references, so a copy shares
''' Parameters, UnitParameters, both glass lists and DrawingErrors with the original, while its
''' scalar fields are independent. On a new instance all reference fields are Nothing and must
''' be created before use.
''' </summary>
Public Structure DrawingInformation

    Public DrawUnit As Boolean
    Public GlassOffsetAttrTable As Integer
    ''' <summary>
    ''' Table having information of DaylightOpening code in Drop in parts 
    ''' </summary>
    Public DLOOffsetAttrTable As Integer
    Public ProductType As ProductTypes
    Public Shape As WindowTypes
    Public Operation As String
    Public ParametricName As String
    Public DeleteGlass As Boolean
    Public GrilleAppID As Integer
    Public GrillePatternID As Integer
    Public GlassCount As Integer
    Public UnitWide As Integer
    ''' <summary>
    ''' used to hold the iteration number of unit on which parametric parts are performing some task
    ''' </summary>
    Public CurrentUnitProcessing As Integer
    ''' <summary>
    ''' general values of parametric module
    ''' </summary>
    Public Parameters As ParametricParameterList
    ''' <summary>
    ''' Unit wise parameter that will be used while unit processing
    ''' </summary>
    Public UnitParameters As Dictionary(Of Integer, ParametricParameterList)
    ''' <summary>
    ''' will save/retrive information from here while preforming unit level calculations.
    ''' </summary>
    Public CurrentUnitGlassList As GlassList
    Public FinalGlassList As GlassList
    ''' <summary>
    ''' holds the number of glasses,if we are form the drawing point of view
    ''' </summary>
    Public HackedGlassCount As Integer
    ''' <summary>
    ''' holds the drawing errors from parametric module
    ''' </summary>
    Public DrawingErrors As ICollection(Of String)
End Structure


#End Region
