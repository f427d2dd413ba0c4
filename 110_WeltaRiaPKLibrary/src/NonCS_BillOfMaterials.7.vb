' Converts bill-of-materials instruction values, given as decimal inches or decimal centimeters,
' into display text in metric or imperial units. Each conversion routine parses Instruction.Value
' with the invariant culture, rounds it with the instruction's Precision and RoundingDirection,
' optionally splits off whole meters or feet, and writes the formatted string back into
' Instruction.Value, so the instruction is both input and output. The rest of the class part is
' overridable hooks whose defaults pass a value through, return a fixed answer or do nothing, plus
' thin wrappers over SharedLibrary calculations. A private routine reads grille questions into
' interior, internal and exterior grille settings.
Imports WeltaRia.PKLibrary.Enums
Imports ZALDETIA.CommonLibrary.Parsing
Imports ZALDETIA.CommonLibrary
Imports SharedLibrary.QnAHelpers
Imports SharedLibrary.MathHelpers
Imports ZALDETIA.CommonLibrary.Exceptions
Imports System.Globalization
Partial Public Class NonCS_BillOfMaterials
    Inherits VSAPKLibrary
#Region " BOM CONVERT INSTRUCTIONS "

#Region " BASE DECIMAL MILLIMETERS + DECIMAL INCHES => DECIMAL MILLIMETERS/FRACTIONAL MILLIMETERS"

    ''' <summary>
    ''' Parses Value as decimal inches, converts to millimeters, rounds at Precision, then formats
    ''' the result as a millimeter fraction with an " MM" suffix. Value must be invariant-culture
    ''' numeric text, with "." as the decimal point, or Single.Parse throws.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_FractionalMillimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        MM = GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture))
        ' Rounding comes before the fraction step, so the fraction conversion receives a value
        ' already rounded at the same Precision and direction.
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = GeneralMath.ConvertDecimalToFraction(MM, Instruction.Precision, Instruction.RoundingDirection) + " MM"
    End Sub

    ''' <summary>
    ''' Same path as the millimeter-precision version, except the fraction step uses Precision * 10
    ''' while the rounding step uses Precision unscaled. For example, Precision 0.1 rounds at 0.1
    ''' but builds the fraction at 1.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_FractionalMillimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        MM = GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture))
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = GeneralMath.ConvertDecimalToFraction(MM, Instruction.Precision * 10.0F, Instruction.RoundingDirection) + " MM"
    End Sub

    Public Overridable Sub Base_DecimalInches_Instruction_DecimalMeterCentimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim CM As Single
        Dim M As Integer
        Dim MM As Single

        ' Dividing the converted millimeters by 10 leaves centimeters in MM from here on, so
        ' Precision is applied in centimeters.
        MM = GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)) / 10.0F
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        ' Whole meters are the truncated hundreds of centimeters: 253.5 gives M = 2 and a
        ' remainder of 53.5, which is written as "2 M 53.5 CM". Math.Truncate goes toward zero, so
        ' -130 gives M = -1 and a remainder of -30.
        M = Convert.ToInt32(Math.Truncate(MM / 100.0F))
        ' The leftover centimeters are rounded a second time at Precision / 10. For example,
        ' Precision 1 rounds the remainder at 0.1.
        CM = SharedLibrary.MathHelpers.Round(MM - (100 * M), Instruction.Precision / 10.0F, Instruction.RoundingDirection)
        Instruction.Value = M.ToString & " M " & CM.ToString & " CM"
    End Sub

    ''' <summary>
    ''' Uses the same meter/centimeter split as the decimal version above, but writes the centimeter
    ''' remainder as a fraction at Precision / 10 instead of as a decimal.
    ''' </summary>
    Public Overridable Sub Base_DecimalInches_Instruction_FractionalMeterCentimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim CM As Single
        Dim M As Integer
        Dim MM As Single

        MM = GeneralMath.ConvertInchesToMillimeters(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)) / 10.0F
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        M = Convert.ToInt32(Math.Truncate(MM / 100.0F))
        CM = SharedLibrary.MathHelpers.Round(MM - (100 * M), Instruction.Precision / 10.0F, Instruction.RoundingDirection)
        Instruction.Value = M.ToString & " M " & GeneralMath.ConvertDecimalToFraction(CM, Instruction.Precision / 10.0F, Instruction.RoundingDirection) & " CM"
    End Sub
#End Region

#Region " BASE DECIMAL CENTIMETERS => DECIMAL INCHES/DECIMAL FEET & INCHES/FRACTIONAL INCHES/FRACTIONAL FEET & INCHES"

    Public Overridable Sub Base_DecimalCentimeters_Instruction_DecimalInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        ' Centimeters times 10 gives millimeters, which are then converted to inches. Despite its
        ' name, MM holds inches after this line.
        MM = GeneralMath.ConvertMillimetersToInches(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F)
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        ' Single.ToString with no culture argument uses the current culture, so the output decimal
        ' separator can differ from the "." that the invariant parse expects.
        Instruction.Value = MM.ToString & """"
    End Sub

    ''' <summary>
    ''' Splits the rounded inches into whole feet and leftover inches. For example, 30 inches gives
    ''' Feet = Truncate(30 / 12) = 2 and Inches = 30 - 24 = 6, written as 2' 6".
    ''' </summary>
    Public Overridable Sub Base_DecimalCentimeters_Instruction_DecimalFeetInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim Feet As Integer
        Dim Inches As Single
        Dim MM As Single
        MM = GeneralMath.ConvertMillimetersToInches(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F)
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        Feet = Convert.ToInt32(Math.Truncate(MM / 12.0F))
        ' The remainder is not rounded again, so it carries only the rounding applied to the total
        ' at Precision.
        Inches = MM - (Feet * 12)
        Instruction.Value = Feet.ToString & "' " & Inches.ToString & """"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_FractionalInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        MM = GeneralMath.ConvertMillimetersToInches(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F)
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        ' The rounded inch value is passed straight to the fraction conversion at the same
        ' Precision, with an inch mark appended.
        Instruction.Value = GeneralMath.ConvertDecimalToFraction(MM, Instruction.Precision, Instruction.RoundingDirection) + """"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_FractionalFeetInches_Precision_Inches(ByVal Instruction As BOMInstruction)
        Dim Feet As Integer
        Dim Inches As Single
        Dim MM As Single
        MM = GeneralMath.ConvertMillimetersToInches(Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F)
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        Feet = Convert.ToInt32(Math.Truncate(MM / 12.0F))
        Inches = MM - (Feet * 12)
        ' The feet part is written as a plain integer. Only the leftover inches go through the
        ' fraction conversion.
        Instruction.Value = Feet.ToString & "' "
        Instruction.Value &= GeneralMath.ConvertDecimalToFraction(Inches, Instruction.Precision, Instruction.RoundingDirection) & """"
    End Sub

#End Region

#Region "1 Decimal Centimeters  to Centimeters, No Unit Measure"
    ''' <summary>
    ''' No unit change happens here: the centimeters are only rounded at Precision and suffixed with
    ''' " CM".
    ''' </summary>
    Public Overridable Sub Base_DecimalCentimeters_Instruction_DecimalCentimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim CM As Single
        CM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)
        CM = SharedLibrary.MathHelpers.Round(CM, Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = CM.ToString & " CM"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_DecimalMeterCentimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim CM As Single
        Dim M As Integer
        Dim RawCM As Single
        RawCM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)
        ' Rounding the whole value first means the meter split sees the rounded total. For
        ' example, 199.96 rounded at 0.1 becomes 200, so it splits as 2 M 0 CM rather than 1 M
        ' 99.96 CM.
        RawCM = SharedLibrary.MathHelpers.Round(RawCM, Instruction.Precision, Instruction.RoundingDirection)
        M = Convert.ToInt32(Math.Truncate(RawCM / 100.0F))
        ' The remainder is rounded again at the same Precision as the total, not at a scaled one.
        CM = SharedLibrary.MathHelpers.Round(RawCM - (M * 100), Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = M.ToString & " M " & CM.ToString & " CM"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_FractionalCentimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim CM As Single
        CM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)
        CM = SharedLibrary.MathHelpers.Round(CM, Instruction.Precision, Instruction.RoundingDirection)
        ' The same rounding as the decimal-centimeter routine, but the value is written as a
        ' centimeter fraction.
        Instruction.Value = GeneralMath.ConvertDecimalToFraction(CM, Instruction.Precision, Instruction.RoundingDirection) & " CM"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_FractionalMeterCenitmeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim M As Integer
        Dim RawCM As Single

        RawCM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)
        RawCM = SharedLibrary.MathHelpers.Round(RawCM, Instruction.Precision, Instruction.RoundingDirection)
        M = Convert.ToInt32(Math.Truncate(RawCM / 100.0F))
        Instruction.Value = M.ToString & " M "
        ' The remainder RawCM - M * 100 is passed unrounded to the fraction conversion. The
        ' fraction conversion receives Precision and RoundingDirection itself.
        Instruction.Value &= GeneralMath.ConvertDecimalToFraction(RawCM - (M * 100), Instruction.Precision, Instruction.RoundingDirection) & " CM"
    End Sub
#End Region

#Region "2 Decimal Centimeters to Millimeters, No Unit Measure"
    Public Overridable Sub Base_DecimalCentimeters_Instruction_DecimalMillimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        ' Multiplying by 10 turns the centimeter input into millimeters before rounding, so
        ' Precision is applied in millimeters.
        MM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        Instruction.Value = MM.ToString & " MM"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_DecimalMillimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        MM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F
        ' Precision is scaled by 10 for the rounding step. For example, Precision 0.1 rounds the
        ' millimeters at 1.
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision * 10.0F, Instruction.RoundingDirection)
        Instruction.Value = MM.ToString & " MM"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_FractionalMillimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        MM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        ' Rounding and the fraction step both use the unscaled Precision in millimeters.
        Instruction.Value = GeneralMath.ConvertDecimalToFraction(MM, Instruction.Precision, Instruction.RoundingDirection) + " MM"
    End Sub

    Public Overridable Sub Base_DecimalCentimeters_Instruction_FractionalMillimeters_Precision_Centimeters(ByVal Instruction As BOMInstruction)
        Dim MM As Single
        MM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture) * 10.0F
        MM = SharedLibrary.MathHelpers.Round(MM, Instruction.Precision, Instruction.RoundingDirection)
        ' Only the fraction step scales Precision by 10. The rounding on the line before uses
        ' Precision as given.
        Instruction.Value = GeneralMath.ConvertDecimalToFraction(MM, Instruction.Precision * 10.0F, Instruction.RoundingDirection) + " MM"
    End Sub

    ''' <summary>
    ''' Produces meters and centimeters, not millimeters: the total is rounded at Precision, and the
    ''' centimeter remainder is rounded again at Precision / 10.
    ''' </summary>
    Public Overridable Sub Base_DecimalCentimeters_Instruction_DecimalMeterCentimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim CM As Single
        Dim M As Integer
        Dim RawCM As Single
        RawCM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)
        RawCM = SharedLibrary.MathHelpers.Round(RawCM, Instruction.Precision, Instruction.RoundingDirection)
        M = Convert.ToInt32(Math.Truncate(RawCM / 100.0F))
        CM = SharedLibrary.MathHelpers.Round(RawCM - (M * 100), Instruction.Precision / 10.0F, Instruction.RoundingDirection)
        Instruction.Value = M.ToString & " M " & CM.ToString & " CM"
    End Sub

    ''' <summary>
    ''' Writes whole meters, then the centimeter remainder as a fraction at Precision /
    ''' 10, after the value is rounded at Precision.
    ''' </summary>
    Public Overridable Sub Base_DecimalCentimeters_Instruction_FractionalMeterCentimeters_Precision_Millimeters(ByVal Instruction As BOMInstruction)
        Dim CM As Single
        Dim M As Integer
        CM = Single.Parse(Instruction.Value, CultureInfo.InvariantCulture)
        CM = SharedLibrary.MathHelpers.Round(CM, Instruction.Precision, Instruction.RoundingDirection)
        ' Whole meters come from truncating CM / 100. For example, 253.5 gives 2, so the text
        ' starts "2 M " and the fraction is built from 53.5.
        M = Convert.ToInt32(Math.Truncate(CM / 100.0F))
        Instruction.Value = M.ToString & " M " & GeneralMath.ConvertDecimalToFraction(CM - (M * 100), Instruction.Precision / 10.0F, Instruction.RoundingDirection) & " CM"
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' TryParse with NumberStyles.Float accepts surrounding whitespace, a sign, a decimal point and
    ''' an exponent, but not thousands separators. On failure it returns False and sets Result to 0
    ''' instead of throwing.
    ''' </summary>
    Protected Function FormatAsSingle(ByVal FormatString As String, ByRef Result As Single) As Boolean
        Return Single.TryParse(FormatString, NumberStyles.Float, CultureInfo.InvariantCulture, Result)
    End Function

    Protected Function SingleToString(ByVal FormatSingle As Single) As String
        ' The "R" round-trip format with the invariant culture gives text that FormatAsSingle
        ' reads back to the same Single value.
        Return FormatSingle.ToString("R", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Each CustomCondition overload answers False unless overridden. The overload that runs is
    ''' chosen by the parameter type.
    ''' </summary>
    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWindowBOMExclusionConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomWrappingBOMExclusionConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomMullBOMExclusionConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomBOMValueConditionParam) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The same condition under the argument names some scripts pass (ConditionName, ConditionParam), handed on by
    ''' the parameter's kind.
    ''' </summary>
    Protected Function CustomCondition(ByVal ConditionName As String, ByVal ConditionParam As Object) As Boolean
        ' The checks run in order: window, then wrapping, then mull. Anything else falls through
        ' to the value-condition overload.
        If TypeOf ConditionParam Is CustomWindowBOMExclusionConditionParam Then Return CustomCondition(ConditionName, DirectCast(ConditionParam, CustomWindowBOMExclusionConditionParam))
        If TypeOf ConditionParam Is CustomWrappingBOMExclusionConditionParam Then Return CustomCondition(ConditionName, DirectCast(ConditionParam, CustomWrappingBOMExclusionConditionParam))
        If TypeOf ConditionParam Is CustomMullBOMExclusionConditionParam Then Return CustomCondition(ConditionName, DirectCast(ConditionParam, CustomMullBOMExclusionConditionParam))
        ' A Nothing parameter matches none of the TypeOf checks, so the value-condition overload
        ' receives Nothing. A parameter of any other unrelated type makes DirectCast throw
        ' InvalidCastException.
        Return CustomCondition(ConditionName, DirectCast(ConditionParam, CustomBOMValueConditionParam))
    End Function

    ''' <summary>
    ''' The default custom value is the string "0", not an empty string.
    ''' </summary>
    Protected Overridable Function CustomBOMValue(ByVal FunctionName As String, ByVal Params As CustomBOMValueParam) As String
        Return "0"
    End Function

    Public Overridable Function CSGetWindowShortDescription(ByVal window As AWindow) As String
        Dim Description As String = window.ShortDescription
        ' Descriptions longer than 50 characters are cut to their first 50 characters, and shorter
        ' ones are returned unchanged. ShortDescription must not be Nothing, because .Length is
        ' read directly.
        If Description.Length > 50 Then
            Description = Description.Substring(0, 50)
        End If
        Return Description
    End Function

    Public Overridable Function CSGetCommonShortDescription(ByVal SourceCommon As MIREVELCommon) As String
        ' When the common holds windows, the label comes from the first window's parent wrapping.
        ' For example, WrapID 7 gives "Wrapping 7". Otherwise the common's own ShortDescription is
        ' returned.
        If SourceCommon.Windows.Count > 0 Then
            Return "Wrapping " & CStr(SourceCommon.Windows(0).ParentWrapping.WrapID)
        End If
        Return SourceCommon.ShortDescription
    End Function

    Public Overridable Function CSGetMullShortDescription(ByVal mull As Mull, ByVal SourceCommon As MIREVELCommon) As String
        ' Returns the enum member name of the mull's type. SourceCommon is not read.
        Return mull.MullType.ToString
    End Function

    ''' <summary>
    ''' The True argument of Obsolete makes any reference to this property a compile-time error, so
    ''' the getter's value is unreachable through normal calls.
    ''' </summary>
    <Obsolete("The BOMLookupRemotely flag can no longer be directly accessed or overridden. Use the WeltaRia.PKLibrary.PKDataAccess class to run any custom queries on the PK database.", True)>
    Public Overridable ReadOnly Property BOMLookupRemotely As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable Function CSGetProductType(ByVal window As AWindow) As String
        ' Reads the current answer's backend name for the "Product Type" item under "Unit Type" on
        ' the window.
        Return SharedLibrary.QnAHelpers.GetCurrentAnswersName(window, "Unit Type", "Product Type", SharedLibrary.NameTypes.BackendName)
    End Function

    Public Overridable Function CSGetProductSeries(ByVal window As AWindow) As String
        ' Same lookup as CSGetProductType, but for the "Series" item under "Unit Type".
        Return SharedLibrary.QnAHelpers.GetCurrentAnswersName(window, "Unit Type", "Series", SharedLibrary.NameTypes.BackendName)
    End Function

    Public Overridable Function CSStoredProcedures(ByVal window As AWindow, ByVal ProcedureIdentifier As String) As String
        ' The default returns an empty string for every procedure identifier.
        Return ""
    End Function

    ''' <summary>
    ''' The window-level filtering hooks answer True for every assembly, instruction, routing code
    ''' and part ID unless an override returns False.
    ''' </summary>
    Public Overridable Function CSAssemblyFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSAssemblyInstructionFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSAssemblyRoutingCodeFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSAssemblyPartFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSAssemblyPartInstructionFiltering(ByVal window As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The wrapping-level filtering hooks take a MIREVELCommon instead of a window and also answer
    ''' True for every ID by default.
    ''' </summary>
    Public Overridable Function CSWrappingAssemblyFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSWrappingAssemblyInstructionFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSWrappingAssemblyRoutingCodeFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSWrappingAssemblyPartFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSWrappingAssemblyPartInstructionFiltering(ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The mull-level filtering hooks receive both the mull and its common and answer True for
    ''' every ID by default.
    ''' </summary>
    Public Overridable Function CSMullAssemblyFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSMullAssemblyInstructionFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSMullAssemblyRoutingCodeFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSMullAssemblyPartFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSMullAssemblyPartInstructionFiltering(ByVal mull As Mull, ByVal common As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As Boolean
        Return True
    End Function

    Public Overridable Function CSCustomAssemblyInstructionValue(ByVal window As AWindow, ByVal AssemblyName As String, ByVal InstructionName As String, ByVal DefaultValue As String) As String
        ' The custom value hooks return DefaultValue unchanged, so the value the caller already
        ' computed stands unless overridden.
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomAssemblyPartValue(ByVal window As AWindow, ByVal AssemblyName As String, ByVal PartName As String, ByVal DefaultValue As Single) As Single
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomAssemblyPartIDValue(ByVal window As AWindow, ByVal AssemblyName As String, ByVal PartName As String, ByVal DefaultValue As String) As String
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomPartInstructionValue(ByVal window As AWindow, ByVal AssemblyName As String, ByVal PartName As String, ByVal InstructionName As String, ByVal DefaultValue As String) As String
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomWrappingAssemblyInstructionValue(ByVal common As MIREVELCommon, ByVal AssemblyName As String, ByVal InstructionName As String, ByVal DefaultValue As String) As String
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomWrappingAssemblyInstructionValue(ByVal common As MIREVELCommon, ByVal mulls As MullList, ByVal AssemblyName As String, ByVal InstructionName As String, ByVal DefaultValue As String) As String
        ' The MullList overload drops the mulls and forwards to the shorter overload, so
        ' overriding only the shorter one also changes what this overload returns.
        Return CSCustomWrappingAssemblyInstructionValue(common, AssemblyName, InstructionName, DefaultValue)
    End Function

    Public Overridable Function CSCustomWrappingAssemblyPartValue(ByVal common As MIREVELCommon, ByVal AssemblyName As String, ByVal PartName As String, ByVal DefaultValue As Single) As Single
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomWrappingAssemblyPartValue(ByVal common As MIREVELCommon, ByVal mulls As MullList, ByVal AssemblyName As String, ByVal PartName As String, ByVal DefaultValue As Single) As Single
        ' Forwards to the overload without mulls, as with the instruction-value pair above.
        Return CSCustomWrappingAssemblyPartValue(common, AssemblyName, PartName, DefaultValue)
    End Function

    Public Overridable Function CSCustomWrappingAssemblyPartIDValue(ByVal common As MIREVELCommon, ByVal AssemblyName As String, ByVal PartName As String, ByVal DefaultValue As String) As String
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomWrappingAssemblyPartIDValue(ByVal common As MIREVELCommon, ByVal mulls As MullList, ByVal AssemblyName As String, ByVal PartName As String, ByVal DefaultValue As String) As String
        ' Forwards to the overload without mulls, so the default stays DefaultValue.
        Return CSCustomWrappingAssemblyPartIDValue(common, AssemblyName, PartName, DefaultValue)
    End Function

    Public Overridable Function CSCustomWrappingPartInstructionValue(ByVal common As MIREVELCommon, ByVal AssemblyName As String, ByVal PartName As String, ByVal InstructionName As String, ByVal DefaultValue As String) As String
        Return DefaultValue
    End Function

    Public Overridable Function CSCustomWrappingPartInstructionValue(ByVal common As MIREVELCommon, ByVal mulls As MullList, ByVal AssemblyName As String, ByVal PartName As String, ByVal InstructionName As String, ByVal DefaultValue As String) As String
        ' Forwards to the overload without mulls, so a single override of the shorter signature
        ' covers both entry points.
        Return CSCustomWrappingPartInstructionValue(common, AssemblyName, PartName, InstructionName, DefaultValue)
    End Function

    ''' <summary>
    ''' The after-calculation hooks are empty by default and have no effect unless overridden.
    ''' </summary>
    Public Overridable Sub CSAfterWindowBOMCalculated(ByVal window As AWindow)
    End Sub

    Public Overridable Sub CSAfterCommonBOMCalculated(ByVal common As MIREVELCommon)
    End Sub

    Public Overridable Sub CSAfterBOMCalculated()
    End Sub

    Public Overridable Function CSGetShape(ByVal window As AWindow) As WindowTypes
        ' The getter hooks from here down return the window's own property unchanged unless
        ' overridden.
        Return window.Shape
    End Function

    Public Overridable Function CSRuleVariableValue(ByVal Rule As BOMRule, ByVal Variable As RuleVariable) As String
        ' By default the rule is ignored and the variable's stored value is returned.
        Return Variable.Value
    End Function

    Public Overridable Function CSGetProductConfiguration(ByVal window As AWindow) As ProductConfigurations
        Return window.ProductConfiguration
    End Function

    Public Overridable Function CSGetBaseProductType(ByVal window As AWindow) As ProductTypes
        Return window.BaseProductType
    End Function

    Public Overridable Function CSGetSubUnitType(ByVal window As AWindow) As SubUnitTypes
        Return window.SubUnitType
    End Function

    Public Overridable Function CSGetProductTypeAsInt(ByVal window As AWindow) As Integer
        Return window.ProductTypeID
    End Function

    Public Overridable Function CSGetProductSeriesAsInt(ByVal window As AWindow) As Integer
        Return window.SeriesID
    End Function

    Public Overridable Function GenerateStringForSKUHashCode(ByVal calculateSKUHashCodeParameters As CalculateSKUHashCodeParameters) As String
        ' The default hash string is empty.
        Return ""
    End Function

    ''' <summary>
    ''' The SKU hash hooks before and after are empty by default.
    ''' </summary>
    Public Overridable Sub BeforeCalculateSKUHashCode(ByVal Params As CalculateSKUHashCodeParameters)
    End Sub

    Public Overridable Sub AfterCalculateSKUHashCode(ByVal Params As CalculateSKUHashCodeParameters)
    End Sub

    ''' <summary>
    ''' Delegates to SharedLibrary.Round. Omitted arguments default to a precision of 1 and the
    ''' Nearest rounding direction.
    ''' </summary>
    Protected Function Round(ByVal Input As Single, Optional ByVal Precision As Single = 1, Optional ByVal Dir As RoundingDirections = RoundingDirections.Nearest) As Single
        Return SharedLibrary.Round(Input, Precision, Dir)
    End Function

    Public Overridable Function CalculateArea(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        ' Unlike the other calculation wrappers, this one passes an extra final False to the
        ' shared routine. All other arguments pass through unchanged.
        Return SharedLibrary.CalculateArea(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, False)
    End Function

    Public Overridable Function CalculateUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        ' Forwards all arguments unchanged to the shared united-inch calculation.
        Return SharedLibrary.CalculateUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Public Overridable Function CalculateRadiusUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return SharedLibrary.CalculateRadiusUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Public Overridable Function CalculateDiagonal(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return SharedLibrary.CalculateDiagonal(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Public Overridable Function CalculateOtherCustomCalculation(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single, ByVal BackendName As String) As Single
        ' BackendName is passed on so the shared routine can pick which custom calculation to run.
        Return SharedLibrary.CalculateOtherCustomCalculation(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, BackendName)
    End Function

    ''' <summary>
    ''' Empty by default. GrilleSettings is ByRef, so an override can change it or replace it
    ''' entirely.
    ''' </summary>
    Public Overridable Sub GetGrilleBOMSettings(ByRef GrilleSettings As GrilleBOMLogic.UnitsGrillesSettings)
    End Sub

    ''' <summary>
    ''' Fills the interior, internal or exterior grille settings from grille questions whose backend
    ''' name contains "GrilleBOM" and is split by "::". The second part names the location and the
    ''' third part names the lookup.
    ''' </summary>
    Private Sub GetGrilleSettingsFromQA(ByVal SourceWindow As AWindow, ByRef GrilleSettings As GrilleBOMLogic.UnitsGrillesSettings)
        Dim GrilleLocation As Integer
        Dim LookupName As String = ""
        Dim LookupValue As String = ""
        GrilleLocation = 0
        Dim CurrentQuestion As Question
        Dim NameParts As String()
        Dim PartIndex As Integer

        ' A Nothing window or a window without a Grilleapp leaves GrilleSettings untouched.
        If SourceWindow IsNot Nothing Then
            If SourceWindow.Grilleapp Is Nothing Then
                Exit Sub
            End If
            For Each CurrentQuestion In SourceWindow.Grilleapp.Questions
                ' CompareMethod.Text makes the match case-insensitive, and "GrilleBOM" may appear
                ' anywhere in the backend name.
                If InStr(CurrentQuestion.BackendName, "GrilleBOM", CompareMethod.Text) > 0 Then
                    ' The per-question values are reset so a name, value or location from an
                    ' earlier question cannot carry into this one.
                    LookupName = ""
                    LookupValue = ""
                    GrilleLocation = 0
                    NameParts = Nothing
                    NameParts = Split(CurrentQuestion.BackendName, "::")
                    ' At least three parts are needed. With fewer, GrilleLocation stays 0 and the
                    ' question is skipped at the final check.
                    If NameParts IsNot Nothing AndAlso NameParts.Length > 2 Then
                        For PartIndex = 0 To NameParts.Length - 1
                            Select Case PartIndex
                                ' Part 0 is ignored, and any parts after index 2 are ignored too.
                                Case 0
                                Case 1
                                    ' Location keywords are compared after ToUpper, so case does
                                    ' not matter. An unrecognised keyword leaves GrilleLocation at
                                    ' 0.
                                    Select Case NameParts(PartIndex).ToUpper
                                        Case "Interior".ToUpper
                                            GrilleLocation = 1
                                        Case "Internal".ToUpper
                                            GrilleLocation = 2
                                        Case "Exterior".ToUpper
                                            GrilleLocation = 3
                                    End Select
                                Case 2
                                    LookupName = NameParts(PartIndex)
                            End Select
                        Next
                    End If
                    ' The value is read according to the question type. Any other type leaves
                    ' LookupValue empty, so the question is skipped.
                    Select Case CurrentQuestion.QuestionType
                        Case QuestionTypes.FloatValue
                            LookupValue = CurrentQuestion.CurrentFloatValue.ToString
                        Case QuestionTypes.StringValue
                            LookupValue = CurrentQuestion.CurrentStringValue
                        Case QuestionTypes.FloatList
                            ' A list question with no current answer leaves LookupValue empty.
                            If CurrentQuestion.CurrentAnswer IsNot Nothing Then
                                LookupValue = CurrentQuestion.CurrentAnswer.FloatValue.ToString
                            End If
                        Case QuestionTypes.StringList
                            If CurrentQuestion.CurrentAnswer IsNot Nothing Then
                                LookupValue = CurrentQuestion.CurrentAnswer.BackendName
                            End If
                    End Select
                    ' All of the following are required: a lookup name, a value, and a recognised
                    ' location. The exact strings "NA" and "-99" are skipped, and these
                    ' comparisons are case-sensitive.
                    If Len(LookupName) > 0 AndAlso Len(LookupValue) > 0 AndAlso GrilleLocation > 0 AndAlso LookupValue <> "NA" AndAlso LookupValue <> "-99" Then
                        ' For example, a question named "GrilleBOM::Exterior::Width" answered 0.75
                        ' sets "Width" to "0.75" on ExteriorGrilles.
                        Select Case GrilleLocation
                            Case 1
                                SetGrilleLookupProperties(GrilleSettings.InteriorGrilles, LookupName, LookupValue)
                            Case 2
                                SetGrilleLookupProperties(GrilleSettings.InternalGrilles, LookupName, LookupValue)
                            Case 3
                                SetGrilleLookupProperties(GrilleSettings.ExteriorGrilles, LookupName, LookupValue)
                        End Select
                    End If
                End If
            Next
        End If
    End Sub

End Class
