''' <summary>
''' Value type; a default instance holds 0 in Duplicate_Removal_Method, whether or not 0 is a
''' named member.
''' </summary>
Public Structure Struct_Description_Settings
    Public Duplicate_Removal_Method As DuplicateRemovalMethod
End Structure

''' <summary>
''' Assigning this structure copies its fields, but the copy shares the DescList and
''' DescList_Unique arrays with the original.
''' </summary>
Public Structure Struct_DescriptionGroup
    Public SortBy As Desc_Sort
    Public Indentifier_Glass As String
    Public Identifier_Unit As String
    ''' <summary>
    ''' Nothing until assigned or ReDim'd; indexing before that throws.
    ''' </summary>
    Public DescList() As Struct_SubDescriptions
    Public DescList_Unique() As Struct_SubDescriptions
    Public Desc_Formatted As String
    Public Type As OptionGroups
    Public Order As Integer
    Public ShowHeaderName As Boolean
    Public HeaderName As String
    Public Report_Column As Integer
    Public Do_Not_Remove_Duplicates As Boolean
    Public Do_Not_Report_Identifiers As Boolean

End Structure

Public Structure Struct_SubDescriptions
    ''' <summary>
    ''' Dim fields in a structure are Public, like Unique_IDs.
    ''' </summary>
    Dim Desc As String
    Dim Location As Location
    Dim ID As Integer
    Dim IDString As String         'String to contains the mulitiple LocationID's and becasue 
    'this is at the glass level, the ID here will usually
    'be glass ID's.
    Public Unique_IDs As String
End Structure
