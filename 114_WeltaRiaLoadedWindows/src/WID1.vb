' Overrides the three Window drawing overloads so each one raises a pair of named before/after
' hooks through LibraryObject, passing the window itself and, in two overloads, the section
' argument.
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Public Class WID1
    Inherits Window

    Public Overrides Sub DrawMe()
        Dim params(0) As Object
        params(0) = Me
        LibraryObject.RunFunction("BeforeWindowDrawMe", params)
        LibraryObject.RunFunction("AfterWindowDrawMe", params)
    End Sub

    Public Overrides Sub DrawMe(ByVal DrawSection As Integer)
        ' Both hooks get the same array, with the window first and the section index second.
        Dim params(1) As Object
        params(0) = Me
        params(1) = DrawSection
        LibraryObject.RunFunction("IndexedBeforeWindowDrawMe", params)
        LibraryObject.RunFunction("IndexedAfterWindowDrawMe", params)
    End Sub

    Public Overrides Sub DrawMe(ByVal ds As DrawingSection)
        ' Base drawing runs first here, so both hooks fire only after it.
        MyBase.DrawMe(ds)
        Dim params(1) As Object
        params(0) = Me
        params(1) = ds
        LibraryObject.RunFunction("SectionedBeforeDrawWindow", params)
        LibraryObject.RunFunction("SectionedAfterDrawWindow", params)
    End Sub
End Class
