Imports System.Reflection
Imports Xunit

''' <summary>The description PK library (id 230) loaded from library\PK230.dll through TelvoTia: the text of its
''' description group list, wrapped at the list's description length.</summary>
Public Class DescriptionWrapTests
    <Fact>
    Public Sub DescriptionGroupList_StartsEachPieceThatPassesTheWidthOnItsOwnLine()
        Dim library As Assembly = PKChainTests.LoadPK(230, "Description").GetType().Assembly
        Dim list As Object = Activator.CreateInstance(library.GetType("WeltaRia.PKLibrary.NonCS_Description+DescriptionGroupList"), New Object() {False})
        Dim group As Object = Activator.CreateInstance(library.GetType("WeltaRia.PKLibrary.NonCS_Description+DescriptionGroup"), New Object() {"1", "Window", 1, "Options", ", "})
        group.Teir = 1
        ' three options of 20 characters each: two of them never fit in one line of 35
        For Each letter In "ABC"
            group.AddToDesc(New String(letter, 20))
        Next
        list.Add(group)
        Dim text As String = list.Description
        Dim indent = vbNewLine & "      "
        Assert.Contains(indent & New String("A"c, 20) & indent & New String("B"c, 20) & indent & New String("C"c, 20), text)
    End Sub
End Class
