''' <summary>
''' The backend names of the garage door's questions and dimensions that the garage door parametrics bind to (the
''' names their messages give, read as their words).
''' </summary>
Public Module GarageDoorConfig
    Public Const GarageDoorQuestionGroupName As String = "Garage Door Questions"
    Public Const GarageDoorCustomNumberOfSectionsQuestionName As String = "Custom Number of Sections"
    Public Const GarageDoorCustomNumberOfPanelsQuestionName As String = "Custom Number of Panels"
    Public Const GarageDoorFinishedSideOffsetQuestionName As String = "Finished Side Offset"
    Public Const GarageDoorFinishedTopOffsetQuestionName As String = "Finished Top Offset"
    Public Const GarageDoorTrackSideOffsetQuestionName As String = "Track Side Offset"
    Public Const GarageDoorTrackTopOffsetQuestionName As String = "Track Top Offset"
    Public Const GarageDoorFinishedGarageDoorWidthDimensionName As String = "Finished Garage Door Width"
    Public Const GarageDoorFinishedGarageDoorHeightDimensionName As String = "Finished Garage Door Height"
    Public Const GarageDoorTrackWidthDimensionName As String = "Track Width"
    Public Const GarageDoorTrackHeightDimensionName As String = "Track Height"
End Module

''' <summary>
''' The backend names of the image questions of a garage door, its sections and panels (AGarageDoorParametric).
''' </summary>
Public Class BackEndNames
    Public Class Questions
        Public Const GarageDoorImageBackEndName As String = "Garage Door Image"
        Public Const GarageDoorImageOffsetBackEndName As String = "Garage Door Image Offset"
        Public Const GarageDoorImageColorMatrixBackEndName As String = "Garage Door Image Color Matrix"
        Public Const GarageDoorSectionImageBackEndName As String = "Garage Door Section Image"
        Public Const GarageDoorSectionImageOffsetBackEndName As String = "Garage Door Section Image Offset"
        Public Const GarageDoorSectionImageColorMatrixBackEndName As String = "Garage Door Section Image Color Matrix"
        Public Const GarageDoorPanelImageBackEndName As String = "Garage Door Panel Image"
        Public Const GarageDoorPanelImageOffsetBackEndName As String = "Garage Door Panel Image Offset"
        Public Const GarageDoorPanelImageColorMatrixBackEndName As String = "Garage Door Panel Image Color Matrix"
        Public Const GarageDoorPanelFilColorBackEndName As String = "Garage Door Panel Fill Color"
    End Class
End Class
