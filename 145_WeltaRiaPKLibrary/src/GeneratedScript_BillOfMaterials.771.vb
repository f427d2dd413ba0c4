Imports System.Math

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

End Class
