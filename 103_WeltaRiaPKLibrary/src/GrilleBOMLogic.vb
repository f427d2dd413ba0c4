''' <summary>
''' The grille bill-of-materials logic's settings that NonCS_Pricing.GetGrilleLiteCountInformation hands to a customer's
''' override (the base does nothing with them). Declared nowhere in the first commit; written from that caller, which
''' reads no member of them.
''' </summary>
Public Class GrilleBOMLogic
    Public Class GrilleBOMSettings
    End Class
End Class
