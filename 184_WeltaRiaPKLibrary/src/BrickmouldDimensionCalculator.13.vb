' Works out door and sidelite slab details from a question group. The chosen slab answer maps to a
' manufacturer, fiberglass slabs read a separate manufacturer question instead, and sidelites get
' a suffix. Glass Energy Star details are read from attribute group 414, keyed by glass code,
' manufacturer and slab manufacturer. Question filtering is ready once either the door panel group
' or the sidelite panel group exists.
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Picks one of four slab questions from the two flags, and returns an empty string when the
    ''' group, question, answer or backend name is missing.
    ''' </summary>
    Private Function GetSlabType(ByVal oQ As WeltaRia.QuestionGroup, ByVal isSidelite As Boolean, ByVal isFiberglass As Boolean) As String
        Dim st As String = ""
        Dim Q As WeltaRia.Question = Nothing
        If Not oQ Is Nothing Then
            If isSidelite Then
                If isFiberglass Then
                    Q = oQ.Questions(qSIDELITEFIBERGLASSSLAB)
                Else
                    Q = oQ.Questions(qSIDELITESTEELSLAB)
                End If
            Else
                If isFiberglass Then
                    Q = oQ.Questions(qDOORPANELFIBERGLASSSLAB)
                Else
                    Q = oQ.Questions(qDOORPANELSTEELSLAB)
                End If
            End If
            If Not Q Is Nothing AndAlso Not Q.CurrentAnswer Is Nothing AndAlso Not Q.CurrentAnswer.BackendName Is Nothing Then
                st = Q.CurrentAnswer.BackendName
            End If
        End If
        Return st
    End Function
    Private Function GetSlabManufacturer(ByVal oQ As WeltaRia.QuestionGroup, ByVal isSidelite As Boolean, ByVal isFiberglass As Boolean) As String
        Dim st As String = ""
        Dim slabType As String = GetSlabType(oQ, isSidelite, isFiberglass)
        ' Both empty and "Unanswered" give no manufacturer, three named slabs give Novatech, and
        ' any other name, known or not, gives Masonite.
        Select Case slabType
            Case ""
                st = ""
            Case "Unanswered"
                st = ""
            Case "Victoria Slab"
                st = "Novatech"
            Case "3-Panel XE Slab"
                st = "Novatech"
            Case "5-Panel Linea"
                st = "Novatech"
            Case Else
                st = "Masonite"
        End Select
        ' For fiberglass, the slab mapping above is discarded. The value starts as Masonite and is
        ' replaced by the answered manufacturer's backend name; an exception keeps Masonite.
        If isFiberglass Then
            st = "Masonite"
            Try
                Dim msg As String = ""
                Dim gQnBE As String = ""
                If isSidelite Then
                    gQnBE = qSIDELITEFIBERGLASSSLABMANUFACTURER
                Else
                    gQnBE = qDOORPANELFIBERGLASSSLABMANUFACTURER
                End If
                If Not (oQ.Questions(gQnBE) Is Nothing) Then
                    If Not oQ.Questions(gQnBE).CurrentAnswer Is Nothing Then
                        st = oQ.Questions(gQnBE).CurrentAnswerBackendName
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        If isSidelite Then
            ' For example, a Novatech sidelite returns "NOVATECH:SIDELITE" after upper-casing.
            st = st & ":Sidelite"
        End If
        Return st.ToUpper
    End Function
    Private Function getGlassEnergyStarDetails(GlassCode As String, Manufacturer As String, SlabManuf As String) As String
        ' Single quotes are doubled so each value stays inside its SQL string literal.
        Dim sql As String = "Select attrvalue from attributes WHERE GroupID = 414 and Attr1 = '" & GlassCode.Replace("'", "''") & "' and attr2 = '" & Manufacturer.Replace("'", "''") & "' and attr3 = '" & SlabManuf.Replace("'", "''") & "'"
        Dim res As String = ""
        Try
            Dim dt As DataTable = Nothing
            FillAttributeDataset(sql, dt)
            If Not dt Is Nothing Then
                ' If several rows match, the last row's first column wins; no rows or a failure
                ' leaves an empty string.
                For Each dr As DataRow In dt.Rows
                    res = dr.Item(0).ToString
                Next
            End If
        Catch ex As Exception
        End Try
        Return res
    End Function
    Public Function IsReadyForQuestionFiltering(ByVal SourceWindow As WeltaRia.AWindow) As Object
        Dim result As Boolean = False
        Try
            ' A missing window throws and is caught, so the result stays False.
            If Not IsNothing(SourceWindow.QuestionGroups(qgDOORPANEL)) Then result = True
            If Not IsNothing(SourceWindow.QuestionGroups(qgSIDELITEPANEL)) Then result = True
        Catch ex As Exception
        End Try
        Return result
    End Function
End Class
