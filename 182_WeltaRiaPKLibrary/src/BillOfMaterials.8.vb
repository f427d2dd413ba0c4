' Overrides the custom exclusion condition hook and passes every call unchanged to the base class.
Partial Class BillOfMaterials
  Inherits GeneratedScript_BillOfMaterials

  Protected Overrides Function CustomCondition(ByVal FunctionName As String, ByVal Params As WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWrappingBOMExclusionConditionParam) As Boolean
    ' Forwards the same name and parameters, so the result always matches the base implementation.
    Return MyBase.CustomCondition(FunctionName, Params)
  End Function

End Class
