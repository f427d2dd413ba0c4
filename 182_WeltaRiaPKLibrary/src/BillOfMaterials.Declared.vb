' What the bill of materials library's files (110, 145, 182) name and no other file declares.
Imports System.Runtime.CompilerServices

''' <summary>
''' The short description types of the BOM templates, as NonCS_BillOfMaterials' own ShortDescriptionTypeID_
''' constants number them.
''' </summary>
Public Enum ShortDescriptionTypes
    Window = 1
    Wrapping = 2
    Mull = 7
End Enum

''' <summary>
''' The unit of measure types NonCS_BillOfMaterials sorts the unit definitions by: the instruction units and the
''' part units.
''' </summary>
Public Enum UomTypes
    InstructionsOnly = 1
    PartsDefinitionOnly = 2
End Enum

''' <summary>
''' The product type ids the sidelite rules compare a window's ProductTypeID with: the product types of these names.
''' </summary>
Public Enum ProductTypeIDs
    SideL = ProductTypes.SideL
    CatDoorSideL = ProductTypes.CatDoorSideL
    CatDoorSingleSideL = ProductTypes.CatDoorSingleSideL
    GenDoorSideL = ProductTypes.GenDoorSideL
    BarnDoorSideL = ProductTypes.BarnDoorSideL
End Enum

''' <summary>
''' The product families the frame width rules compare a window's product type with.
''' </summary>
Public Class PKServer
    Public Enum Family
        TL500AluminumSunroom = ProductTypes.TL500AluminumSunroom
    End Enum
End Class

''' <summary>
''' The grille pattern ids the colonial grille rules select on (a grille pattern's GPI).
''' </summary>
Public Enum GrillePatternGPI
    Custom
    SnapInGrilles
    SDLColonial
    TDLColonial
End Enum

Public Module BillOfMaterialsExtensions
    ''' <summary>
    ''' The value of the dimension of that backend name, 0 when the list holds none.
    ''' </summary>
    <Extension()>
    Public Function GetDimensionValue(ByVal dimensions As DimensionList, ByVal backendName As String) As Single
        Dim found As Dimension = dimensions(backendName)
        If found Is Nothing Then Return 0
        Return found.Value
    End Function

    ''' <summary>
    ''' The question of that name, Nothing when the list holds none (the list's own lookup by name).
    ''' </summary>
    <Extension()>
    Public Function GetItemByName(ByVal questions As QuestionList, ByVal name As String) As Question
        Return questions(name)
    End Function

    ''' <summary>
    ''' The question group of that name, Nothing when the list holds none.
    ''' </summary>
    <Extension()>
    Public Function GetItemByName(ByVal groups As QuestionGroupList, ByVal name As String) As QuestionGroup
        Return groups(name)
    End Function
    ''' <summary>
    ''' Finds the question of that name in the list; False, and Nothing, when it holds none.
    ''' </summary>
    <Extension()>
    Public Function TryGetValue(ByVal questions As QuestionList, ByVal name As String, ByRef value As Question) As Boolean
        value = questions(name)
        Return value IsNot Nothing
    End Function

    ''' <summary>
    ''' The window's question group of that name, Nothing when it has none.
    ''' </summary>
    <Extension()>
    Public Function GetQuestionGroup(ByVal window As AWindow, ByVal name As String) As QuestionGroup
        Return window.QuestionGroups(name)
    End Function

    ''' <summary>
    ''' The group's question of that name, Nothing when it has none.
    ''' </summary>
    <Extension()>
    Public Function GetQuestion(ByVal group As QuestionGroup, ByVal name As String) As Question
        Return group.Questions(name)
    End Function

    ''' <summary>
    ''' The shared functions' GetQuestion (035), which the name above would otherwise hide from the files that call it
    ''' unqualified.
    ''' </summary>
    Public Function GetQuestion(ByVal window As Window, ByVal groupName As String, ByVal questionName As String) As Question
        Return CSSharedFunctions.GetQuestion(window, groupName, questionName)
    End Function

    ''' <summary>
    ''' The window's FindQuestion that hands back the found group's name instead of the group. A group's id is a Guid,
    ''' so the integer id the callers pass stays as they gave it.
    ''' </summary>
    <Extension()>
    Public Function FindQuestion(ByVal window As AWindow, ByVal groupName As String, ByVal questionName As String, ByRef foundGroupName As String, ByRef foundGroupID As Integer?, ByRef foundQuestion As Question) As AWindow
        Dim foundGroup As QuestionGroup = Nothing
        Dim found As AWindow = window.FindQuestion(groupName, questionName, foundGroup, foundQuestion)
        If foundGroup IsNot Nothing Then
            foundGroupName = foundGroup.Name
        End If
        Return found
    End Function

    ''' <summary>
    ''' A marker in the debug output with the memory in use, where a script asks for one.
    ''' </summary>
    Public Sub MarkMemory()
        Debug.WriteLine("MarkMemory: " & GC.GetTotalMemory(False) & " bytes")
    End Sub
End Module

''' <summary>
''' Whether the scripts may read questions from cloned question lists; off unless a caller turns it on.
''' </summary>
Public Class XmlUtilityClass
    Public Shared Property CanUseClonedQuestions As Boolean
End Class

''' <summary>
''' The French names of question groups and questions that the French scripts look up. There is no mapping table, so
''' a name is looked up as it is written.
''' </summary>
Public Class CS_LanguageMappings
    Public Shared Function GetFrench(ByVal name As String) As String
        Return name
    End Function
End Class

''' <summary>
''' The option set a window rule declares its working variable as (the rules declare it and never read it).
''' </summary>
Public MustInherit Class AOptionSet
End Class

''' <summary>
''' The rule section a door panel rule passes for a variable that covers all components.
''' </summary>
Public Enum eComponents
    AllComponents
End Enum
