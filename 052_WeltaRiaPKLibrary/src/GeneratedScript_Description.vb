''' <summary>
''' The generated layer of the description PK library (id 230), between 146's NonCS_Description and 052's Description,
''' which inherits it and overrides NonCS_Description's hooks through it. It adds no rule of its own, so the base hooks
''' run unchanged where Description overrides none.
''' </summary>
Public Class GeneratedScript_Description
    Inherits NonCS_Description
End Class
