' The two types MultiPanelSlidingDoor.DrawMeLayers declares locals of (a horizontal line container and a
' frame) and never uses: written from those lines, they hold nothing.
Public Class HLineContainer
End Class

Public Class Frame
End Class
