' Reads single values from the current assembly's instruction list and builds a kit description
' from a database lookup. The GetSframeCode through GetNobleId functions share one pattern: each
' scans m_oCurrentAssembly.Instructions for one fixed instruction name and returns that
' instruction's value. Each returns an empty string when there is no current assembly or no
' instruction matches. GetSideliteOriginalWidth takes the sidelite panel width and rounds it up to
' one of four sizes. The kit description function picks sidelite or door panel question names from
' the window's product type, reads the glass size and moulding answers, and uses them with the
' slab code as keys into the attributes table.
Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region " GetSframeCode "

    ''' <summary>
    ''' Each matching instruction overwrites str, so if the name appears more than once, the last
    ''' match in list order is returned; the window argument does not affect the result.
    ''' </summary>
    Public Function GetSframeCode(ByRef window As WeltaRia.Window) As String
        Dim str As String = ""
        If Not m_oCurrentAssembly Is Nothing Then
            For Each bomInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If bomInstruction.Name = "S-Frame Code" Then
                    str = bomInstruction.Value
                End If
            Next
        End If
        Return str
    End Function

#End Region

#Region " GetMouldingID "

    Public Function GetMouldingID(ByRef window As WeltaRia.Window) As String
        Dim str As String = ""
        If Not m_oCurrentAssembly Is Nothing Then
            For Each bomInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If bomInstruction.Name = "Glass Moulding Code" Then
                    str = bomInstruction.Value
                End If
            Next
        End If
        Return str
    End Function

#End Region

#Region " GetDecLiteId "

    Public Function GetDecLiteId(ByRef window As WeltaRia.Window) As String
        Dim str As String = ""
        If Not m_oCurrentAssembly Is Nothing Then
            For Each bomInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If bomInstruction.Name = "Decorative Lite Code" Then
                    str = bomInstruction.Value
                End If
            Next
        End If
        Return str
    End Function

#End Region

#Region " GetThermoId "

    Public Function GetThermoId(ByRef window As WeltaRia.Window) As String
        Dim str As String = ""
        If Not m_oCurrentAssembly Is Nothing Then
            For Each bomInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If bomInstruction.Name = "Thermo Code" Then
                    str = bomInstruction.Value
                End If
            Next
        End If
        Return str
    End Function

#End Region

#Region " GetSweepType "

    Public Function GetSweepType(ByRef window As WeltaRia.Window) As String
        Dim str As String = ""
        If Not m_oCurrentAssembly Is Nothing Then
            For Each bomInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If bomInstruction.Name = "Sweep Type" Then
                    str = bomInstruction.Value
                End If
            Next
        End If
        Return str
    End Function

#End Region

#Region " GetNobleId "

    Public Function GetNobleId(ByRef window As WeltaRia.Window) As String
        Dim str As String = ""
        If Not m_oCurrentAssembly Is Nothing Then
            For Each bomInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentAssembly.Instructions
                If bomInstruction.Name = "Noble Panel Code" Then
                    str = bomInstruction.Value
                End If
            Next
        End If
        Return str
    End Function

#End Region

#Region " Return to Original Glass Width "

    Public Function GetSideliteOriginalWidth(ByRef oCommon As WeltaRia.MIREVELCommon) As String
        Dim str As String = ""
        Dim X_Size As Single = 0
        ' The panel width comes back as text and is parsed to a Single; the branches below assign
        ' whole numbers to str, which Visual Basic turns into their string form.
        str = GetSidelitePanelWidth(oCommon)
        X_Size = Convert.ToSingle(str)
        ' Widths snap up to the next size: 10 gives "12", 13.5 gives "14", 20 gives "34", and
        ' anything above 34, such as 40, gives "42".
        If X_Size <= 12 Then
            str = 12
        ElseIf X_Size <= 14 Then
            str = 14
        ElseIf X_Size <= 34 Then
            str = 34
        Else
            str = 42
        End If
        Return str
    End Function

#End Region


#Region " KITS "

    ''' <summary>
    ''' Question names for the glass moulding answer: sidelite product types use the first, and door
    ''' panels use the second.
    ''' </summary>
    Private Const qSIDELITEGLASSMOULDING As String = "Sidelite Glass Moulding"
    Private Const qDOORPANELGLASSMOULDING As String = "Glass Moulding"


    Private Function GetFiberglassSlab_Description_MastergrainKIT(ByVal ow As Window, ByVal SlabCode As String) As String
        Dim sSQL, answerGlassSize, answerGlassMoulding As String
        Dim sM, desc As String
        sM = ""
        desc = ""

        Dim bPanel As Boolean = False
        Dim groupName As String
        Dim qGLASSSIZE As String
        Dim qGLASSMOULDING As String

        ' These five sidelite product types read their answers from the sidelite panel group;
        ' every other product type is treated as a door panel.
        If ow.ProductTypeID = ProductTypeIDs.SideL _
        Or ow.ProductTypeID = ProductTypeIDs.CatDoorSideL _
        Or ow.ProductTypeID = ProductTypeIDs.CatDoorSingleSideL _
        Or ow.ProductTypeID = ProductTypeIDs.GenDoorSideL _
        Or ow.ProductTypeID = ProductTypeIDs.BarnDoorSideL Then
            groupName = qgSIDELITEPANEL
            bPanel = True
            qGLASSMOULDING = qSIDELITEGLASSMOULDING
            qGLASSSIZE = qSIDELITEGLASSSIZE
        Else
            groupName = qgDOORPANEL
            qGLASSMOULDING = qDOORPANELGLASSMOULDING
            qGLASSSIZE = qDOORPANELGLASSSIZE
        End If

        ' The backend names of the size and moulding answers become attr3 and attr2 in the query,
        ' with SlabCode as attr1. Single quotes in all three are doubled so they stay inside the
        ' SQL string literals.
        answerGlassSize = CSSharedFunctions.GetAnswerBackendName(ow, groupName, qGLASSSIZE)
        answerGlassMoulding = CSSharedFunctions.GetAnswerBackendName(ow, groupName, qGLASSMOULDING)

        ' query the database for the description
        sSQL = "Select attrvalue, flddesc from  attributes where groupid = 553 and attr1 = '" & Replace(SlabCode, "'", "''") & "' and attr2 = '" & Replace(answerGlassMoulding, "'", "''") & "' and attr3 = '" & Replace(answerGlassSize, "'", "''") & "'"
        Try
            Dim pkdal As New PKDataAccess(Me)
            Dim dtr As DataTable = Nothing
            Dim ds As DataSet = pkdal.ExecuteQuery(sSQL)
            If Not ds Is Nothing Then
                If ds.Tables.Count > 0 Then
                    dtr = ds.Tables(0)
                End If
            End If
            ' When several rows match, each one overwrites sM and desc, so the values from the
            ' last returned row are used.
            If dtr IsNot Nothing Then
                For Each row As DataRow In dtr.Rows
                    sM = row.Item(0).ToString
                    desc = row.Item(1).ToString
                Next
            End If
        Catch ex As Exception
            ' do nothing
        End Try

        ' An exception anywhere in the lookup leaves sM empty, as does a result with no rows, and
        ' both cases lead to an empty return.
        If sM <> "" Then
            ' The attribute value appears twice, so attrvalue "X" with flddesc "D" yields "X | X
            ' D".
            Return sM & " | " & sM & " " & desc
        End If

        Return ""

    End Function

#End Region


End Class
