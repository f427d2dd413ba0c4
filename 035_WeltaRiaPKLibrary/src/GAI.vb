''' <summary>
''' The grille applications that CSSharedFunctions codes by id (AGrilleApp.GAI): GH<n> is grille application n.
''' </summary>
Public Enum GAI
    GH0 = 0
    GH1 = 1
    GH2 = 2
    GH3 = 3
    GH4 = 4
    GH10 = 10
End Enum
