' Adds a single Boolean field, CF_IsSlabInTrackPoint, to the partial WindowInfo_WNAIV959 class
' nested in GeneratedScript_BillOfMaterials.
Imports ZALDETIA.Components
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services
Imports ZALDETIA.Protocols
Imports ZALDETIA.BusinessLayer
Imports WeltaRia.Util
Imports WeltaRia.Reporting

Imports WeltaRia.DataAccessInterface
Imports WeltaRia.DynamicData
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNAIV959

        ''' <summary>
        ''' This starts False, the Boolean default.
        ''' </summary>
        Public CF_IsSlabInTrackPoint As Boolean



    End Class

End Class
