''' <summary>
''' The grille bill-of-materials logic's settings that NonCS_Pricing.GetGrilleLiteCountInformation hands to a customer's
''' override (the base does nothing with them). That caller reads no member of them.
''' </summary>
Public Class GrilleBOMLogic
    Public Class GrilleBOMSettings
    End Class
End Class
