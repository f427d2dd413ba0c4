''' <summary>
''' Extends the base bill-of-materials calculation: for each top-level mull group, two library
''' routines run on its CommonDLL, and the resulting CustomProcess flag is copied onto that group's
''' common items, their additional lines, and the items of its direct child groups.
''' </summary>
Public Class WindowGroup
    Inherits WeltaRia.WindowGroup

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub CalculateBOM()
        ' The base calculation finishes before any of the flag work below starts.
        MyBase.CalculateBOM()
        
        For Each m As AMullWindowGroup In Me.mullWindowGroups
            ' Set anew for each group, so a group without CommonDLL passes False to its
            ' sub-groups.
            Dim CustomProcess As Boolean = False
            If Not m.CommonDLL Is Nothing Then
                ' Both library calls run on this group's CommonDLL before its CustomProcess value
                ' is read back on the next steps.
                LibraryObject.RunPKLibraryClassFunction(235, "Pricing", "Pricing", New Object() {m.CommonDLL})
                LibraryObject.RunPKLibraryClassFunction(235, "Pricing", "SetCustomProcess", New Object() {m.CommonDLL})
                CustomProcess = m.CommonDLL.CustomProcess
                
                For Each aCommon As VSACommon In m.CommonDLL.Children
                    aCommon.CustomProcess = CustomProcess
                    For Each additionalLine As VSACommon In aCommon.AdditionalLines
                        additionalLine.CustomProcess = CustomProcess
                    Next
                Next
            End If
            ' Only direct children are visited. A child's CommonDLL gets no library calls and just
            ' inherits the parent's flag, and grandchildren are left unchanged.
            For Each m2 As AMullWindowGroup In m.Children
                If Not m2.CommonDLL Is Nothing Then
                    For Each aCommon As VSACommon In m2.CommonDLL.Children
                        aCommon.CustomProcess = CustomProcess
                        For Each additionalLine As VSACommon In aCommon.AdditionalLines
                            additionalLine.CustomProcess = CustomProcess
                        Next
                    Next
                End If
            Next
        Next
    End Sub

End Class
