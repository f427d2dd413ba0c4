' Supplies the lookup and formatting functions of the partial NonCS_BillOfMaterials class. The
' lookups read instruction values from other assemblies and parts, and read the dimensions,
' option, answer and question answers of the ReferenceMull carried in a
' BOMLookupRoutineAttributes. Every lookup returns a string, so a missing item comes back as a
' descriptive message instead of an exception. Numbers are formatted with the round-trip "R"
' specifier in the invariant culture. The format routines build a key from unit names and dispatch
' to a conversion routine, which parses an instruction's Value, rounds and converts it, and
' overwrites Value with unit-suffixed text.
Imports System.Text

Partial Public Class NonCS_BillOfMaterials
    Inherits VSAPKLibrary

#Region "Declarations"
#Region "References"

#End Region
#Region "Cached Resource Variables"

#End Region
#Region "Resource Collections"

#End Region
#Region "Enums"
#End Region
#End Region
#Region "Other Line Item Lookup Functions"

    ''' <summary>
    ''' Resolves an assembly by name, then returns the Value of the first instruction on it whose
    ''' Name equals sInstructionName. The literal "Current Assembly" selects m_oCurrentAssembly. Any
    ''' other name must already be a key in m_dcCreatedAssemblies, so an assembly not yet created at
    ''' call time is not found. Failures come back as readable message strings in place of the
    ''' value.
    ''' </summary>
    Protected Overridable Function GetOtherAssemblyInstructionValue(ByRef oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal sAssemblyName As String, ByVal sInstructionName As String) As String
        ' Records the requested assembly and instruction names on the caller's attributes object
        ' before any lookup. Because the parameter is ByRef, these stay set after return whether
        ' or not anything is found.
        oBomLookupRoutinesAttributes.OtherAssemblyName = sAssemblyName
        oBomLookupRoutinesAttributes.OtherInstructionName = sInstructionName
        Dim oCurrentBOMInstruction As BOMInstruction
        Dim oAssembly As BOMAssembly
        Dim sReturnString As String
        Dim bFoundInstruction As Boolean

        sReturnString = String.Empty
        oAssembly = Nothing
        bFoundInstruction = False

        ' The keyword is matched as a literal string; no other alias selects the current assembly.
        If sAssemblyName = "Current Assembly" Then
            oAssembly = Me.m_oCurrentAssembly
        ElseIf m_dcCreatedAssemblies.ContainsKey(sAssemblyName) Then
            oAssembly = m_dcCreatedAssemblies.Item(sAssemblyName)
        End If

        ' oAssembly is also Nothing when "Current Assembly" is requested but m_oCurrentAssembly is
        ' unset, and both cases produce the same not-found message.
        If oAssembly Is Nothing Then
            sReturnString = "No '" & sAssemblyName & "' assembly was found. It is possible that assembly has not been created yet."
        Else
            If oAssembly.Instructions IsNot Nothing Then
                ' Exit For stops at the first match, so when instruction names are duplicated the
                ' earliest one in the collection wins.
                For Each oCurrentBOMInstruction In oAssembly.Instructions
                    If oCurrentBOMInstruction.Name = sInstructionName Then
                        sReturnString = oCurrentBOMInstruction.Value
                        bFoundInstruction = True

                        Exit For
                    End If
                Next oCurrentBOMInstruction

                ' Example: asking assembly "Frame" for instruction "Cut" when no instruction has
                ' that name returns the message naming both "Cut" and "Frame", not an empty
                ' string.
                If Not bFoundInstruction Then
                    sReturnString = "No '" & sInstructionName & "' instruction was found on the '" & sAssemblyName & "' assembly. It is possible that instruction has not been created yet."
                End If
            Else
                ' A Nothing Instructions collection is reported with the same message as a
                ' collection with no match.
                sReturnString = "No '" & sInstructionName & "' instruction was found on the '" & sAssemblyName & "' assembly. It is possible that instruction has not been created yet."
            End If

        End If

        Return sReturnString
    End Function

    ''' <summary>
    ''' Performs the same assembly resolution as GetOtherAssemblyInstructionValue, then a part
    ''' lookup, then an instruction lookup on that part. Here the attributes argument is ByVal and
    ''' is never written. The assembly must resolve even when the current part is requested, because
    ''' the part step runs only inside the found-assembly branch.
    ''' </summary>
    Protected Overridable Function GetOtherPartInstructionValue(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal sAssemblyName As String, ByVal sPartName As String, ByVal sInstructionName As String) As String
        Dim oCurrentBOMInstruction As BOMInstruction
        Dim oCurrentPart As BOMPart
        Dim oAssembly As BOMAssembly
        Dim oPart As BOMPart
        Dim sReturnString As String
        Dim bFoundInstruction As Boolean

        sReturnString = String.Empty
        oAssembly = Nothing
        oPart = Nothing
        bFoundInstruction = False

        If sAssemblyName = "Current Assembly" Then
            oAssembly = Me.m_oCurrentAssembly
        ElseIf m_dcCreatedAssemblies.ContainsKey(sAssemblyName) Then
            oAssembly = m_dcCreatedAssemblies.Item(sAssemblyName)
        End If

        If oAssembly Is Nothing Then
            sReturnString = "No '" & sAssemblyName & "' assembly was found. It is possible that assembly has not been created yet."
        Else

            ' "Current Part" takes m_oCurrentPart directly and is not checked against the resolved
            ' assembly's Parts. Any other name is searched in oAssembly.Parts, and the first match
            ' wins.
            If sPartName = "Current Part" Then
                oPart = Me.m_oCurrentPart
            ElseIf oAssembly.Parts IsNot Nothing Then
                For Each oCurrentPart In oAssembly.Parts
                    If oCurrentPart.Name = sPartName Then
                        oPart = oCurrentPart
                        Exit For
                    End If
                Next
            End If

            ' Reached both when the named part is absent and when m_oCurrentPart is Nothing for a
            ' "Current Part" request.
            If oPart Is Nothing Then
                sReturnString = "No '" & sPartName & "' part was found on the '" & sAssemblyName & "' assembly. It is possible that part has not been created yet."
            Else
                If oPart.Instructions IsNot Nothing Then
                    For Each oCurrentBOMInstruction In oPart.Instructions
                        If oCurrentBOMInstruction.Name = sInstructionName Then
                            sReturnString = oCurrentBOMInstruction.Value
                            bFoundInstruction = True
                            Exit For
                        End If
                    Next oCurrentBOMInstruction

                    ' The message names the part rather than the assembly, unlike the
                    ' assembly-level lookup.
                    If Not bFoundInstruction Then
                        sReturnString = "No '" & sInstructionName & "' instruction was found on the '" & sPartName & "' Part. It is possible that instruction has not been created yet."
                    End If
                Else
                    sReturnString = "No '" & sInstructionName & "' instruction was found on the '" & sPartName & "' Part. It is possible that instruction has not been created yet."
                End If
            End If

        End If

        Return sReturnString
    End Function

    ''' <summary>
    ''' Returns the mull's long dimension: Width for a horizontal mull and Height for any other
    ''' orientation. Example: a horizontal mull 72 wide and 2 high gives "72", and a vertical mull 2
    ''' wide and 72 high also gives "72".
    ''' </summary>
    Public Overridable Function GetMullLength(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim fLength As Single
        Dim oMull As Mull = oBomLookupRoutinesAttributes.ReferenceMull

        If oMull.MullOrientation = MullOrientations.Horizontal Then
            fLength = oMull.Width
        Else
            fLength = oMull.Height
        End If
        ' "R" with the invariant culture yields a round-trip string with a period as the decimal
        ' separator. The text therefore parses back to the same Single regardless of regional
        ' settings.
        Return fLength.ToString("R", System.Globalization.CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Mirror of GetMullLength, returning the dimension across the mull: Height when horizontal and
    ''' Width otherwise. The 72 by 2 horizontal mull gives "2".
    ''' </summary>
    Public Overridable Function GetMullThickness(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim fLength As Single
        Dim oMull As Mull = oBomLookupRoutinesAttributes.ReferenceMull

        If oMull.MullOrientation = MullOrientations.Horizontal Then
            fLength = oMull.Height
        Else
            fLength = oMull.Width
        End If
        Return fLength.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function


    ''' <summary>
    ''' Returns the raw Width whatever the orientation; GetMullLength and GetMullThickness are the
    ''' orientation-aware versions.
    ''' </summary>
    Public Overridable Function GetMullWidth(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return oBomLookupRoutinesAttributes.ReferenceMull.Width.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Overridable Function GetMullHeight(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return oBomLookupRoutinesAttributes.ReferenceMull.Height.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Returns the enum member name from ToString, such as "Horizontal", not a formatted label.
    ''' </summary>
    Public Overridable Function GetMullOrientation(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return oBomLookupRoutinesAttributes.ReferenceMull.MullOrientation.ToString()
    End Function

    ''' <summary>
    ''' Both option-name getters share GetMullOptionNameP, with the flag choosing BackendName (True)
    ''' or DisplayName (False).
    ''' </summary>
    Public Overridable Function GetMullOptionBackendName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return GetMullOptionNameP(oBomLookupRoutinesAttributes, True)
    End Function

    Public Overridable Function GetMullOptionDisplayName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return GetMullOptionNameP(oBomLookupRoutinesAttributes, False)
    End Function

    ''' <summary>
    ''' When ReferenceMull.SelectedMullOption is Nothing, a fixed message string is returned in
    ''' place of either name.
    ''' </summary>
    Private Function GetMullOptionNameP(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal ReturnBackendName As Boolean) As String
        Dim oMullOption As MullOption
        Dim sReturnString As String

        oMullOption = oBomLookupRoutinesAttributes.ReferenceMull.SelectedMullOption

        If IsNothing(oMullOption) Then
            sReturnString = "No mull option selected"
        Else
            If ReturnBackendName Then
                sReturnString = oMullOption.BackendName
            Else
                sReturnString = oMullOption.DisplayName
            End If
        End If

        Return sReturnString
    End Function

    ''' <summary>
    ''' Maps the four listed MullTypes to spaced labels. Any other value leaves the result as the
    ''' empty string rather than falling back to the enum's own name.
    ''' </summary>
    Public Overridable Function GetMullType(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim sMullType As String = String.Empty

        Select Case oBomLookupRoutinesAttributes.ReferenceMull.MullType
            Case MullTypes.AlignedWidth : sMullType = "Aligned Width"
            Case MullTypes.CommonFrame : sMullType = "Common Frame"
            Case MullTypes.FactoryMull : sMullType = "Factory Mull"
            Case MullTypes.FieldMull : sMullType = "Field Mull"
        End Select

        Return sMullType

    End Function

    ''' <summary>
    ''' The mull's numeric Value is formatted the same round-trip, invariant way as its dimensions.
    ''' </summary>
    Public Overridable Function GetMullValue(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return oBomLookupRoutinesAttributes.ReferenceMull.Value.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The four answer getters differ only in which field of ReferenceMull.CurrentAnswer they
    ''' request from GetMullValueAnswerP.
    ''' </summary>
    Public Overridable Function GetMullValueAnswerBackendName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return GetMullValueAnswerP(oBomLookupRoutinesAttributes, VirtualFunctionQuestionAnswerType.BackendName)
    End Function

    Public Overridable Function GetMullValueAnswerDisplayName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return GetMullValueAnswerP(oBomLookupRoutinesAttributes, VirtualFunctionQuestionAnswerType.DisplayName)
    End Function

    Public Overridable Function GetMullValueAnswerFloatValue(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return GetMullValueAnswerP(oBomLookupRoutinesAttributes, VirtualFunctionQuestionAnswerType.FloatValue)
    End Function

    Public Overridable Function GetMullValueAnswerStringValue(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Return GetMullValueAnswerP(oBomLookupRoutinesAttributes, VirtualFunctionQuestionAnswerType.StringValue)
    End Function

    ''' <summary>
    ''' The parameter shares its name with the enum type, which is why each comparison below reaches
    ''' the enum through NonCS_BillOfMaterials. If the value matches none of the four branches, the
    ''' empty string set below is returned.
    ''' </summary>
    Private Function GetMullValueAnswerP(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal VirtualFunctionQuestionAnswerType As VirtualFunctionQuestionAnswerType) As String
        Dim oMullValueAnswer As Answer
        Dim sReturnString As String

        oMullValueAnswer = oBomLookupRoutinesAttributes.ReferenceMull.CurrentAnswer
        sReturnString = String.Empty

        If IsNothing(oMullValueAnswer) Then
            sReturnString = "No answer selected for mull"
        Else
            If VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.BackendName Then
                sReturnString = oMullValueAnswer.BackendName
            ElseIf VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.DisplayName Then
                sReturnString = oMullValueAnswer.DisplayName
            ElseIf VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.FloatValue Then
                ' FloatValue is the only numeric field here, so it alone needs round-trip
                ' invariant formatting; the other fields are returned as stored.
                sReturnString = oMullValueAnswer.FloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
            ElseIf VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.StringValue Then
                sReturnString = oMullValueAnswer.StringValue
            End If

        End If

        Return sReturnString
    End Function

    ''' <summary>
    ''' The four question getters pass a question name and the requested answer field to
    ''' GetMullQuestionCurrentAnswerP.
    ''' </summary>
    Public Overridable Function GetMullQuestionCurrentAnswerBackendName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Return GetMullQuestionCurrentAnswerP(oBomLookupRoutinesAttributes, QuestionName, VirtualFunctionQuestionAnswerType.BackendName)
    End Function

    Public Overridable Function GetMullQuestionCurrentAnswerDisplayName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Return GetMullQuestionCurrentAnswerP(oBomLookupRoutinesAttributes, QuestionName, VirtualFunctionQuestionAnswerType.DisplayName)
    End Function

    Public Overridable Function GetMullQuestionCurrentAnswerFloatValue(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Return GetMullQuestionCurrentAnswerP(oBomLookupRoutinesAttributes, QuestionName, VirtualFunctionQuestionAnswerType.FloatValue)
    End Function

    Public Overridable Function GetMullQuestionCurrentAnswerStringValue(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Return GetMullQuestionCurrentAnswerP(oBomLookupRoutinesAttributes, QuestionName, VirtualFunctionQuestionAnswerType.StringValue)
    End Function

    ''' <summary>
    ''' The result depends on the question type first. Number and Text questions return their
    ''' current typed value whatever field was requested, and only other question types consult
    ''' CurrentAnswer with the requested field. Example: asking a Number question whose current
    ''' value is 12.5 for its BackendName still yields "12.5".
    ''' </summary>
    Private Function GetMullQuestionCurrentAnswerP(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String, ByVal VirtualFunctionQuestionAnswerType As VirtualFunctionQuestionAnswerType) As String
        Dim oMullQuestionAnswer As ExtensibleMullAnswer
        Dim oMullQuestion As ExtensibleMullQuestion
        Dim lQuestions As ExtensibleMullQuestionList
        Dim sReturnString As String
        Dim bItemFound As Boolean

        lQuestions = oBomLookupRoutinesAttributes.ReferenceMull.Questions
        sReturnString = String.Empty
        bItemFound = False

        If Not IsNothing(lQuestions) Then
            ' A Nothing result from Item is treated as a missing question. Once a question is
            ' found, bItemFound stops the final check from overwriting the result, including the
            ' no-answer message.
            oMullQuestion = lQuestions.Item(QuestionName)
            If Not IsNothing(oMullQuestion) Then
                bItemFound = True
                If oMullQuestion.QuestionType = QuestionTypes.Number Then
                    sReturnString = oMullQuestion.CurrentFloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                ElseIf oMullQuestion.QuestionType = QuestionTypes.Text Then
                    sReturnString = oMullQuestion.CurrentStringValue
                Else

                    oMullQuestionAnswer = oMullQuestion.CurrentAnswer

                    If IsNothing(oMullQuestionAnswer) Then
                        sReturnString = "No answer selected for question """ & QuestionName & """"
                    Else
                        If VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.BackendName Then
                            sReturnString = oMullQuestionAnswer.BackendName
                        ElseIf VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.DisplayName Then
                            sReturnString = oMullQuestionAnswer.DisplayName
                        ElseIf VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.FloatValue Then
                            sReturnString = oMullQuestionAnswer.FloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                        ElseIf VirtualFunctionQuestionAnswerType = NonCS_BillOfMaterials.VirtualFunctionQuestionAnswerType.StringValue Then
                            sReturnString = oMullQuestionAnswer.StringValue
                        End If
                    End If
                End If
            End If
        End If

        ' Reached when Questions is Nothing or when no question matched the name.
        If Not bItemFound Then
            sReturnString = "Question """ & QuestionName & """ does not exist"
        End If

        Return sReturnString
    End Function

#End Region
#Region "Format Routines"


    ''' <summary>
    ''' Builds a key from three unit names with their spaces stripped, joined by underscores in the
    ''' order base, instruction unit, precision unit. It then calls the conversion routine for that
    ''' key. Example: base "Decimal Inches", an instruction unit named "Fractional Inches" and a
    ''' precision unit named "Inches" give
    ''' "Base_DecimalInches_Instruction_FractionalInches_Precision_Inches".
    ''' </summary>
    Public Overridable Sub FormatUOMInstructionsValue(ByVal Instruction As BOMInstruction)
        ' The base unit comes from GetBaseUnitOfMeasure, which is "Decimal Inches" unless
        ' overridden. Without an override, only the Base_DecimalInches cases can match.
        Dim oBaseUOM As UnitOfMeasure = GetBaseUnitOfMeasure()
        Dim oSB As New Text.StringBuilder
        Dim sUnderScore As String
        Dim sCase As String

        sUnderScore = "_"

        oSB.Append("Base")
        oSB.Append(sUnderScore)
        oSB.Append(oBaseUOM.Name.Replace(" ", ""))
        oSB.Append(sUnderScore)
        oSB.Append("Instruction")
        oSB.Append(sUnderScore)
        oSB.Append(Instruction.UOM.Name.Replace(" ", ""))
        oSB.Append(sUnderScore)
        oSB.Append("Precision")
        oSB.Append(sUnderScore)
        oSB.Append(Instruction.PrecisionUOM.Name.Replace(" ", ""))

        sCase = oSB.ToString()

        ' A key that matches no case leaves Instruction.Value unchanged and raises no error. A new
        ' unit combination therefore needs both a case here and a routine to call.
        Select Case sCase
            Case "Base_DecimalInches_Instruction_DecimalInches_Precision_Inches" : Base_DecimalInches_Instruction_DecimalInches_Precision_Inches(Instruction)
            Case "Base_DecimalInches_Instruction_DecimalFeetInches_Precision_Inches" : Base_DecimalInches_Instruction_DecimalFeetInches_Precision_Inches(Instruction)
            Case "Base_DecimalInches_Instruction_FractionalInches_Precision_Inches" : Base_DecimalInches_Instruction_FractionalInches_Precision_Inches(Instruction)
            Case "Base_DecimalInches_Instruction_FractionalFeetInches_Precision_Inches" : Base_DecimalInches_Instruction_FractionalFeetInches_Precision_Inches(Instruction)
            Case "Base_DecimalInches_Instruction_DecimalCentimeters_Precision_Centimeters" : Base_DecimalInches_Instruction_DecimalCentimeters_Precision_Centimeters(Instruction)
            Case "Base_DecimalInches_Instruction_DecimalMeterCentimeters_Precision_Centimeters" : Base_DecimalInches_Instruction_DecimalMeterCentimeters_Precision_Centimeters(Instruction)
            Case "Base_DecimalInches_Instruction_FractionalCentimeters_Precision_Centimeters" : Base_DecimalInches_Instruction_FractionalCentimeters_Precision_Centimeters(Instruction)
            Case "Base_DecimalInches_Instruction_FractionalMeterCentimeters_Precision_Centimeters" : Base_DecimalInches_Instruction_FractionalMeterCenitmeters_Precision_Centimeters(Instruction)

            Case "Base_DecimalCentimeters_Instruction_DecimalInches_Precision_Inches" : Base_DecimalCentimeters_Instruction_DecimalInches_Precision_Inches(Instruction)
            Case "Base_DecimalCentimeters_Instruction_DecimalFeetInches_Precision_Inches" : Base_DecimalCentimeters_Instruction_DecimalFeetInches_Precision_Inches(Instruction)
            Case "Base_DecimalCentimeters_Instruction_FractionalInches_Precision_Inches" : Base_DecimalCentimeters_Instruction_FractionalInches_Precision_Inches(Instruction)
            Case "Base_DecimalCentimeters_Instruction_FractionalFeetInches_Precision_Inches" : Base_DecimalCentimeters_Instruction_FractionalFeetInches_Precision_Inches(Instruction)
            Case "Base_DecimalCentimeters_Instruction_DecimalCentimeters_Precision_Centimeters" : Base_DecimalCentimeters_Instruction_DecimalCentimeters_Precision_Centimeters(Instruction)
            Case "Base_DecimalCentimeters_Instruction_DecimalMeterCentimeters_Precision_Centimeters" : Base_DecimalCentimeters_Instruction_DecimalMeterCentimeters_Precision_Centimeters(Instruction)
            Case "Base_DecimalCentimeters_Instruction_FractionalCentimeters_Precision_Centimeters" : Base_DecimalCentimeters_Instruction_FractionalCentimeters_Precision_Centimeters(Instruction)
            Case "Base_DecimalCentimeters_Instruction_FractionalMeterCentimeters_Precision_Centimeters" : Base_DecimalCentimeters_Instruction_FractionalMeterCenitmeters_Precision_Centimeters(Instruction)

            ' Millimeter instruction units pair with either millimeter or centimeter precision
            ' units, and each pairing has its own routine.
            Case "Base_DecimalInches_Instruction_DecimalMillimeters_Precision_Millimeters" : Base_DecimalInches_Instruction_DecimalMillimeters_Precision_Millimeters(Instruction)
            Case "Base_DecimalInches_Instruction_DecimalMillimeters_Precision_Centimeters" : Base_DecimalInches_Instruction_DecimalMillimeters_Precision_Centimeters(Instruction)

            Case "Base_DecimalInches_Instruction_FractionalMillimeters_Precision_Millimeters" : Base_DecimalInches_Instruction_FractionalMillimeters_Precision_Millimeters(Instruction)
            Case "Base_DecimalInches_Instruction_FractionalMillimeters_Precision_Centimeters" : Base_DecimalInches_Instruction_FractionalMillimeters_Precision_Centimeters(Instruction)

            Case "Base_DecimalInches_Instruction_DecimalMeterCentimeters_Precision_Millimeters" : Base_DecimalInches_Instruction_DecimalMeterCentimeters_Precision_Millimeters(Instruction)

            Case "Base_DecimalInches_Instruction_FractionalMeterCentimeters_Precision_Millimeters" : Base_DecimalInches_Instruction_FractionalMeterCentimeters_Precision_Millimeters(Instruction)

            Case "Base_DecimalCentimeters_Instruction_DecimalMillimeters_Precision_Millimeters" : Base_DecimalCentimeters_Instruction_DecimalMillimeters_Precision_Millimeters(Instruction)

            Case "Base_DecimalCentimeters_Instruction_DecimalMillimeters_Precision_Centimeters" : Base_DecimalCentimeters_Instruction_DecimalMillimeters_Precision_Centimeters(Instruction)

            Case "Base_DecimalCentimeters_Instruction_FractionalMillimeters_Precision_Millimeters" : Base_DecimalCentimeters_Instruction_FractionalMillimeters_Precision_Millimeters(Instruction)

            Case "Base_DecimalCentimeters_Instruction_FractionalMillimeters_Precision_Centimeters" : Base_DecimalCentimeters_Instruction_FractionalMillimeters_Precision_Centimeters(Instruction)

            Case "Base_DecimalCentimeters_Instruction_DecimalMeterCentimeters_Precision_Millimeters" : Base_DecimalCentimeters_Instruction_DecimalMeterCentimeters_Precision_Millimeters(Instruction)

            Case "Base_DecimalCentimeters_Instruction_FractionalMeterCentimeters_Precision_Millimeters" : Base_DecimalCentimeters_Instruction_FractionalMeterCentimeters_Precision_Millimeters(Instruction)
        End Select

    End Sub

    ''' <summary>
    ''' Overridable so a derived class can change which unit the stored instruction values are read
    ''' in. The unit is looked up by its display name.
    ''' </summary>
    Public Overridable Function GetBaseUnitOfMeasure() As UnitOfMeasure
        Return InstructionsUnitOfMeasure.GetUnitOfMeasureByName("Decimal Inches")
    End Function

    ''' <summary>
    ''' Each routine below reads Instruction.Value as an invariant-culture number in the base unit,
    ''' rounds it with the instruction's Precision and RoundingDirection, and overwrites Value with
    ''' formatted text. A non-numeric Value makes Single.Parse throw. Here the number stays in
    ''' inches and gains the inch mark; the VB literal """" is a single double-quote character.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_DecimalInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim fInches As Single

        fInches = SharedLibrary.MathHelpers.Round(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture), Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = fInches.ToString() + """"

    End Sub

    ''' <summary>
    ''' Rounds the total inches first, then splits them into whole feet and a remainder. Example:
    ''' 30.5 gives iFeet = Truncate(2.5417) = 2 and a remainder of 30.5 - 24 = 6.5, so Value becomes
    ''' 2' 6.5". Truncate moves toward zero, so -30.5 gives -2 feet and -6.5 inches.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_DecimalFeetInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim fInches As Single
        Dim iFeet As Integer
        Dim fRemainingInches As Single

        fInches = SharedLibrary.MathHelpers.Round(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture), Instruction.Precision, Instruction.RoundingDirection)
        iFeet = Convert.ToInt32(Math.Truncate(fInches / 12))
        fRemainingInches = fInches - (12 * iFeet)
        Instruction.Value = iFeet.ToString() + "' " + fRemainingInches.ToString() + """"
    End Sub

    ''' <summary>
    ''' The value is rounded as a decimal first, then handed to ConvertDecimalToFraction with the
    ''' same precision and direction.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_FractionalInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim fInches As Single

        fInches = SharedLibrary.MathHelpers.Round(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture), Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = CommonLibrary.GeneralMath.ConvertDecimalToFraction(fInches, Instruction.Precision, Instruction.RoundingDirection) + """"

    End Sub

    ''' <summary>
    ''' Splits feet exactly as the decimal feet-inches routine does. Only the inch remainder is
    ''' converted to a fraction; the feet stay a whole number followed by an apostrophe.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_FractionalFeetInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim fInches As Single
        Dim iFeet As Integer
        Dim fRemainingInches As Single

        fInches = SharedLibrary.MathHelpers.Round(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture), Instruction.Precision, Instruction.RoundingDirection)
        iFeet = Convert.ToInt32(Math.Truncate(fInches / 12))
        fRemainingInches = fInches - (12 * iFeet)
        Instruction.Value = iFeet.ToString() + "' " + CommonLibrary.GeneralMath.ConvertDecimalToFraction(fRemainingInches, Instruction.Precision, Instruction.RoundingDirection) + """"
    End Sub

    ''' <summary>
    ''' Converts inches to millimeters, divides by 10 to get centimeters, and only then rounds. The
    ''' precision therefore applies to centimeters, not inches.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_DecimalCentimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim fCentimeters As Single

        fCentimeters = (CommonLibrary.GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture)) / 10)
        fCentimeters = SharedLibrary.MathHelpers.Round(fCentimeters, Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = fCentimeters.ToString() + " CM"
    End Sub

    ''' <summary>
    ''' After rounding, the centimeters are split into whole meters and a remainder. Example: 381 cm
    ''' gives iMeters = 3 and a remainder of 81, written as 3 M 81 CM. The remainder is rounded
    ''' again so that leftover digits from the single-precision subtraction do not appear.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_DecimalMeterCentimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim fCentimeters As Single
        Dim fRemainingCentimeters As Single
        Dim iMeters As Integer

        fCentimeters = (CommonLibrary.GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture)) / 10)

        fCentimeters = SharedLibrary.MathHelpers.Round(fCentimeters, Instruction.Precision, Instruction.RoundingDirection)
        iMeters = Convert.ToInt32(Math.Truncate(fCentimeters / 100))
        fRemainingCentimeters = SharedLibrary.MathHelpers.Round(fCentimeters - (100 * iMeters), Instruction.Precision, Instruction.RoundingDirection)

        Instruction.Value = iMeters.ToString + " M " + fRemainingCentimeters.ToString + " CM"
    End Sub

    ''' <summary>
    ''' The conversion and rounding match the decimal centimeter routine, but the result is written
    ''' as a fraction followed by CM.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_FractionalCentimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim fCentimeters As Single

        fCentimeters = (CommonLibrary.GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture)) / 10)
        fCentimeters = SharedLibrary.MathHelpers.Round(fCentimeters, Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = CommonLibrary.GeneralMath.ConvertDecimalToFraction(fCentimeters, Instruction.Precision, Instruction.RoundingDirection) + " CM"
    End Sub

    ''' <summary>
    ''' Splits meters as the decimal meter-centimeter routine does, with only the remaining
    ''' centimeters written as a fraction.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_FractionalMeterCenitmeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim fCentimeters As Single
        Dim fRemainingCentimeters As Single
        Dim iMeters As Integer

        fCentimeters = (CommonLibrary.GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture)) / 10)

        fCentimeters = SharedLibrary.MathHelpers.Round(fCentimeters, Instruction.Precision, Instruction.RoundingDirection)
        iMeters = Convert.ToInt32(Math.Truncate(fCentimeters / 100))
        fRemainingCentimeters = SharedLibrary.MathHelpers.Round(fCentimeters - (100 * iMeters), Instruction.Precision, Instruction.RoundingDirection)

        Instruction.Value = iMeters.ToString + " M " + CommonLibrary.GeneralMath.ConvertDecimalToFraction(fRemainingCentimeters, Instruction.Precision, Instruction.RoundingDirection) + " CM"
    End Sub

    ''' <summary>
    ''' Millimeters are rounded directly with the instruction's precision and suffixed with MM.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_DecimalMillimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim fMillimeters As Single

        fMillimeters = CommonLibrary.GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture))
        fMillimeters = SharedLibrary.MathHelpers.Round(fMillimeters, Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = fMillimeters.ToString() + " MM"
    End Sub

    Public Overridable Sub Base_DecimalInches_Instruction_DecimalMillimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim fMillimeters As Single

        fMillimeters = CommonLibrary.GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, System.Globalization.CultureInfo.InvariantCulture))
        ' The precision is multiplied by 10 before rounding the millimeter value, moving a
        ' centimeter-based precision onto millimeters; a precision of 0.5 becomes 5. The output is
        ' still written in millimeters.
        fMillimeters = SharedLibrary.MathHelpers.Round(fMillimeters, Instruction.Precision * 10, Instruction.RoundingDirection)
        Instruction.Value = fMillimeters.ToString() + " MM"

    End Sub

#End Region
End Class
