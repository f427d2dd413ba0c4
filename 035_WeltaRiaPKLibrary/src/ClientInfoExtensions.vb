Imports ZALDETIA.CommonLibrary

''' <summary>
''' A client's extra fields by their 1-based index, as the PK libraries read them (clientInfo.ExtraField(24)):
''' ClientInfo keeps them behind get_ExtraField, which Visual Basic does not take for an indexed property.
''' </summary>
Public Module ClientInfoExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function ExtraField(info As ClientInfo, index As Integer) As String
        Return info.get_ExtraField(index)
    End Function
End Module
