' Holds four text fields describing a blind: type, description, frame colour and slat colour.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.INIFileAPI

Public Structure BlindsBreakdown
    Public Type As String
    Public Description As String
    Public FrameColor As String
    Public SlatColor As String
End Structure
