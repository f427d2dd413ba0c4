' Declares, for the nested holder WindowInfo_WNPE128, slots for the Frame group, its exterior and
' transom frame material questions and their answer strings, plus a step that copies the window's
' product type into iPType.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    Partial Private Class WindowInfo_WNPE128
        Public oWindow As AWindow
#Region "DATABASE COLUMNS"

#Region "GROUP - Frame"
        Public Group1_Frame As QuestionGroup
#Region "QUESTION Exterior Frame Material"
        Public Q2_Frame_ExteriorFrameMaterial As Question
        Public QV2_Frame_ExteriorFrameMaterialAnswer As String
#End Region
#Region "QUESTION Transom Frame Material"
        Public Q3_Frame_TransomFrameMaterial As Question
        Public QV3_Frame_TransomFrameMaterialAnswer As String
#End Region
#End Region
#End Region

#Region "JIT_IN_PK_INIT"
        <JitInPKCaching()>
        Private Sub InitOtherFields()
            ' With no window, iPType keeps whatever value it already held.
            If oWindow Is Nothing Then Exit Sub
            iPType = oWindow.ProductType
        End Sub
#End Region
#Region "JIT_PRIVATE_METHODS"
#End Region
#Region " PUBLIC_METHODS"
#End Region
    End Class

End Class
