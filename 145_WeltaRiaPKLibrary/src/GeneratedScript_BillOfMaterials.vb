Option Strict Off

''' <summary>
''' This class should be used to add additional functionality to the BillOfMaterials class
''' </summary>
''' <remarks>This class, itself, integrates with other partial class files to complete the functionality of the class</remarks>
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ''' <summary>
    ''' Declared explicitly so a parameterless constructor still exists if other partial files add
    ''' constructors with parameters.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class
