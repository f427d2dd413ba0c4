' Gives each glass pane questions cloned from the pattern's question set, then labels each pane's
' questions by where the pane sits. ApplyLayout drives the flow: it runs Initialize when the first
' pane has no questions yet, then SetVisibility, then adjusts two named questions on every pane.
' Initialize draws the window first when there are no panes, then hides the pattern-level
' questions and resets each pane's questions to zero and visible.
Option Explicit On
Imports WeltaRia.Interface
Imports ZALDETIA.Common
Imports ZALDETIA.CommonLibrary


Public Class GP20
    Inherits clsGrillePattern

    Public Sub New()

    End Sub

    Public Overrides Sub Initialize()

        If glass.Count <= 0 Then
            window.DrawMe()
        End If

        For Each g As Glass In glass
            g.Questions = Questions.Clone()
        Next

        For Each q As Question In Questions
            q.Visible = False
        Next

        For Each g As Glass In glass
            For Each q As Question In g.Questions
                q.CurrentFloatValue = 0
                q.Visible = True
            Next
        Next

    End Sub

    Public Overrides Sub QuestionChangeLogic(changedquestion As Question, origquestion As Question)
        If glass.Count = 1 Then

        End If

    End Sub

    Public Overrides Sub ApplyLayout()

        If glass(0).Questions.Count = 0 Then
            Initialize()
        End If

        SetVisibility()

        For Each g As Glass In glass
            ' The rename runs only when the question exists, so "Number of Radius Bars" is shown
            ' as "Number of Diamond Lites".
            If Not g.Questions.Item("Number of Radius Bars") Is Nothing Then
                g.Questions.Item("Number of Radius Bars").DisplayName = Replace(g.Questions.Item("Number of Radius Bars").DisplayName, "Radius Bars", "Diamond Lites")
            End If
            g.Questions.Item("Grille Division Type").Visible = False
            g.Questions.Item("Grille Division Type").CurrentAnswer = g.Questions.Item("Grille Division Type").Answers("Custom")
        Next

    End Sub

    Private Sub SetVisibility()
        Dim j As Integer
        Dim r(1), c(1) As Double
        Dim gCount As Integer = glass.Count
        Dim Position As String

        j = 1
        For Each g As Glass In glass

            ' With two panes a position is chosen only when a strict gap separates them; touching
            ' or overlapping panes get none. Example: pane 1 at StartY 0, Height 10 and pane 2 at
            ' StartY 12 give 0+10<12, so pane 1 is "Lower" and pane 2 "Upper".
            Select Case gCount
                Case 1

                Case 2
                    If glass(0).StartY + glass(0).Height < glass(1).StartY Then
                        If j = 1 Then Position = "Lower"
                        If j = 2 Then Position = "Upper"
                    ElseIf glass(1).StartY + glass(1).Height < glass(0).StartY Then
                        If j = 1 Then Position = "Upper"
                        If j = 2 Then Position = "Lower"
                    ElseIf glass(0).StartX + glass(0).Width < glass(1).StartX Then
                        If j = 1 Then Position = "Left"
                        If j = 2 Then Position = "Right"
                    ElseIf glass(1).StartX + glass(1).Width < glass(0).StartX Then
                        If j = 1 Then Position = "Right"
                        If j = 2 Then Position = "Left"
                    End If

                Case 3
                    If j = 1 Then Position = "Left"
                    If j = 2 Then Position = "Center"
                    If j = 3 Then Position = "Right"
            End Select

            ' The first pane is always renamed, even with no position, so its display name becomes
            ' the bare backend name.
            If Len(Position) > 0 Or j = 1 Then

                If Len(Position) > 0 Then Position &= " "

                For Each q As Question In g.Questions
                    q.Visible = True
                    q.DisplayName = Position & q.BackendName
                Next

            End If

            ' Position is declared outside the loop, so clearing it stops one pane's label
            ' carrying over to the next.
            Position = Nothing
            j += 1
        Next

    End Sub

End Class
