' Works out the part quantity string for window case 15. The current value rc is passed through a
' chain of rules: each matching rule either replaces it with an instruction value read from the
' current assembly or a window dimension, or changes it by a fixed constant. Every step is written
' to the BOM history under its rule number. GetWindowPartInstructionValue_Case15_R66953 is the
' entry point. It tests PartID, AssemblyID and the window series, then hands rc to helper
' functions. Because rc is threaded through in order, a later matching rule overwrites or builds
' on what an earlier one produced.
Imports System.Math
Imports ZALDETIA.BOMFramework
Imports ZALDETIA.BusinessObjects.Attributes
Imports ZALDETIA.BusinessObjects.Forms
Imports ZALDETIA.BusinessObjects
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.ProductLine.Miscellaneous.Constants
Imports ZALDETIA.ProductLine.Windows
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

''' <summary>
''' Always replaces the incoming rc with the current assembly's "Screen Height" instruction value
''' and logs that under rule 66932. The If (True) guard always passes, so rc's earlier content is
''' never used.
''' </summary>
Private Function GetWindowPartInstructionValue_Case15_R66933(AssemblyID As Integer, PartID As Integer, InstructionID As _
Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, _
oAttributes As BOMLookupRoutineAttributes) As String

Dim sTest As String = String.Empty
If ( True ) Then
sTest = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Screen Height")
rc = sTest
AddHistoryLogEntryVirtualFunctionRule( _
	66932, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Screen Height"} )
End If

Return rc
End Function


''' <summary>
''' Dispatcher for case 15. The blocks run top to bottom on the same rc, so their order decides the
''' result. For example, part 592 first takes the slider sash height and is then reduced by 4.1875
''' in the next block. Part 358 can be set by the assembly 129 helper, then doubled, then divided by
''' 12.
''' </summary>
Private Function GetWindowPartInstructionValue_Case15_R66953(AssemblyID As Integer, PartID As Integer, InstructionID As _
Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, _
oAttributes As BOMLookupRoutineAttributes) As String

Dim sBuffer As String
Dim iBuffer As Single
Dim iBuffer2 As Single

sBuffer = String.Empty
iBuffer = 0
iBuffer2 = 0

' Parts 287 and 288 start from the slider sash width and discard any value that came in.
If (PartID = 287 OrElse PartID = 288) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Sash Width")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	66952, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Sash Width"} )
End If

' Part 592 is included here on purpose: the following block subtracts from this sash height, not
' from the caller's value.
If (PartID = 286 OrElse PartID = 285 OrElse PartID = 592) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Sash Height")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	66954, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Sash Height"} )
End If

If (PartID = 592) Then 
sBuffer = "4.1875"

' rc and the constant are parsed as Single before the arithmetic. With a sash height of "30" the
' result is 30 - 4.1875 = 25.8125. If rc is not numeric but not empty, it is left as it is. If rc
' is empty, it becomes an error message.
If ( FormatAsSingle( rc, iBuffer ) ) Then 
	If ( FormatAsSingle( sBuffer, iBuffer2 ) ) Then 
		iBuffer = iBuffer - iBuffer2
		rc = SingleToString( iBuffer )
	Else
		rc = sBuffer
	End If

ElseIf ( rc.Length = 0 ) Then
	' m_sError is filled with the rule number and the operation verb, so the output names the rule
	' that had no value to work on.
	rc = String.Format( m_sError, "83810", "subtract from" )
End If

' The subtract step is logged whether the arithmetic succeeded, was skipped, or produced the error
' text.
AddHistoryLogEntryStandardValueRule( 83810, rc, AssemblyID, _
	InstructionID, PartID, -1, BomHistoryActions.Subtract, 
	BomHistoryTargets.PartQuantity, "4.1875" )
End If

' Parts 193 and 46 are overwritten with the screen height. This discards anything the blocks above
' assigned.
If (PartID = 193 OrElse PartID = 46) Then 
rc = GetWindowPartInstructionValue_Case15_R70209(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
End If

' Parts 47, 48 and 606 are overwritten with the screen width.
If (PartID = 47 OrElse PartID = 48 OrElse PartID = 606) Then 
rc = GetWindowPartInstructionValue_Case15_R70207(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
End If

' The assembly-based helpers run after the part-based rules, so for assemblies 129, 126, 127 and
' 128 their results take precedence over those rules.
If (AssemblyID = 129) Then 
rc = GetWindowPartInstructionValue_Case15_R67782(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
End If

If (AssemblyID = 126) Then 
rc = GetWindowPartInstructionValue_Case15_R67757(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
End If

' In series 1, part 418 is set to a fixed "67" whatever rc held before.
If (PartID = 418 AndAlso winProps.iSeriesID = 1) Then 
sBuffer = "67"
rc = sBuffer
AddHistoryLogEntryStandardValueRule( 67647, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, "67" )
End If

If (AssemblyID = 127 OrElse AssemblyID = 128) Then 
rc = GetWindowPartInstructionValue_Case15_R67063(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
End If

' Loads rule 68349's main properties into oRule before CSRuleVariableValue receives it, so the
' question lookup below runs with this rule's settings.
oRule.SetMainProperties(68349,0,0,0,15,0)
' Part 358 is doubled only when the frame question's answer matches this exact text. Any other
' answer leaves the value unchanged before the division below.
If (PartID = 358 AndAlso CSRuleVariableValue(oRule,New RuleVariable( _
"QV11_Frame_CompleteDoorAnswer",RuleVariableTypes.ScriptQuestion,winProps.QV11_Frame_CompleteDoorAnswer,RuleSections.Frame, _
"Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)") Then 
sBuffer = "2"

If ( FormatAsSingle( rc, iBuffer ) ) Then 
	If ( FormatAsSingle( sBuffer, iBuffer2 ) ) Then 
		iBuffer = iBuffer * iBuffer2
		rc = SingleToString( iBuffer )
	Else
		rc = sBuffer
	End If

ElseIf ( rc.Length = 0 ) Then
	rc = String.Format( m_sError, "68349", "multiply by" )
End If

AddHistoryLogEntryStandardValueRule( 68349, rc, AssemblyID, _
	InstructionID, PartID, -1, BomHistoryActions.Multiply, 
	BomHistoryTargets.PartQuantity, "2" )
End If

' Part 358 is always divided by 12, after any doubling. Example: a horizontal length of 60 with
' the two-panel answer gives 60 × 2 = 120 and then 120 / 12 = 10; with any other answer it gives
' 60 / 12 = 5.
If (PartID = 358) Then 
sBuffer = "12"

If ( FormatAsSingle( rc, iBuffer ) ) Then 
	If ( FormatAsSingle( sBuffer, iBuffer2 ) ) Then 
		iBuffer = iBuffer / iBuffer2
		rc = SingleToString( iBuffer )
	Else
		rc = sBuffer
	End If

ElseIf ( rc.Length = 0 ) Then
	rc = String.Format( m_sError, "68350", "divide by" )
End If

AddHistoryLogEntryStandardValueRule( 68350, rc, AssemblyID, _
	InstructionID, PartID, -1, BomHistoryActions.Divide, 
	BomHistoryTargets.PartQuantity, "12" )
End If

Return rc
End Function


''' <summary>
''' Same as rule 66932: rc is always replaced by the "Screen Height" instruction value, but it is
''' logged under rule 70208.
''' </summary>
Private Function GetWindowPartInstructionValue_Case15_R70209(AssemblyID As Integer, PartID As Integer, InstructionID As _
Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, _
oAttributes As BOMLookupRoutineAttributes) As String

Dim sTest As String = String.Empty
If ( True ) Then
sTest = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Screen Height")
rc = sTest
AddHistoryLogEntryVirtualFunctionRule( _
	70208, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Screen Height"} )
End If

Return rc
End Function


''' <summary>
''' Always replaces rc with the current assembly's "Screen Width" instruction value and logs it
''' under rule 70205.
''' </summary>
Private Function GetWindowPartInstructionValue_Case15_R70207(AssemblyID As Integer, PartID As Integer, InstructionID As _
Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, _
oAttributes As BOMLookupRoutineAttributes) As String

Dim sTest As String = String.Empty
If ( True ) Then
sTest = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Screen Width")
rc = sTest
AddHistoryLogEntryVirtualFunctionRule( _
	70205, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Screen Width"} )
End If

Return rc
End Function


''' <summary>
''' Rules for assembly 129. Each part number is mapped to a named slider instruction value of the
''' current assembly, and a few parts then get a fixed offset. Parts not matched here keep the rc
''' they arrived with.
''' </summary>
Private Function GetWindowPartInstructionValue_Case15_R67782(AssemblyID As Integer, PartID As Integer, InstructionID As _
Integer, rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, _
oAttributes As BOMLookupRoutineAttributes) As String

Dim sBuffer As String
Dim iBuffer As Single
Dim iBuffer2 As Single

sBuffer = String.Empty
iBuffer = 0
iBuffer2 = 0

If (PartID = 281) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Wood Length Horizontal")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	67781, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Wood Length Horizontal"} )
End If

If (PartID = 409) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Aluminum Flashing Exterior")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	67796, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Aluminum Flashing Exterior"} )
End If

' Part 410 depends on the window series. Series 1 uses the frame barrier value, series 18 uses the
' horizontal length minus 0.125, and any other series leaves rc unchanged.
If (PartID = 410 AndAlso winProps.iSeriesID = 1) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Frame Barrier")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	67797, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Frame Barrier"} )
End If

If (PartID = 410 AndAlso winProps.iSeriesID = 18) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Horizontal Length")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	68346, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Horizontal Length"} )
' The 0.125 is subtracted from the horizontal length just read; for example, 48 becomes 47.875.
sBuffer = "0.125"

If ( FormatAsSingle( rc, iBuffer ) ) Then 
	If ( FormatAsSingle( sBuffer, iBuffer2 ) ) Then 
		iBuffer = iBuffer - iBuffer2
		rc = SingleToString( iBuffer )
	Else
		rc = sBuffer
	End If

ElseIf ( rc.Length = 0 ) Then
	rc = String.Format( m_sError, "84353", "subtract from" )
End If

AddHistoryLogEntryStandardValueRule( 84353, rc, AssemblyID, _
	InstructionID, PartID, -1, BomHistoryActions.Subtract, 
	BomHistoryTargets.PartQuantity, "0.125" )
End If

If (PartID = 412) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Track Horizontal Length Interior")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	67794, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Track Horizontal Length Interior"} )
End If

If (PartID = 439) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Wood Sill Protector")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	67818, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Wood Sill Protector"} )
End If

If (PartID = 411) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Track Horizontal Length Exterior")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	67795, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Track Horizontal Length Exterior"} )
End If

' Part 297 starts from the window's Frame Width rather than an assembly instruction. Then 1.625 is
' added, and one more is added for two brickmould answers. For example, 36 becomes 37.625, and
' with a matching answer 38.625.
If (PartID = 297) Then 
sBuffer = GetWindowDimensionValue(oAttributes,"Frame Width")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	80051, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Dimension Value (Window)",  _
	New String(){"Frame Width"} )
sBuffer = "1.625"

If ( FormatAsSingle( rc, iBuffer ) ) Then 
	If ( FormatAsSingle( sBuffer, iBuffer2 ) ) Then 
		iBuffer = iBuffer + iBuffer2
		rc = SingleToString( iBuffer )
	Else
		rc = sBuffer
	End If

ElseIf ( rc.Length = 0 ) Then
	rc = String.Format( m_sError, "80050", "add to" )
End If

AddHistoryLogEntryStandardValueRule( 80050, rc, AssemblyID, _
	InstructionID, PartID, -1, BomHistoryActions.Add, 
	BomHistoryTargets.PartQuantity, "1.625" )
End If

' Sets rule 87634's properties on oRule before the brickmould question is read, for the same
' reason as rule 68349 in the dispatcher.
oRule.SetMainProperties(87634,0,0,0,15,0)
' Either brickmould answer qualifies. The question is looked up once for each comparison, and the
' doubled quote stands for a literal inch mark in the answer text.
If (PartID = 297 AndAlso (CSRuleVariableValue(oRule,New RuleVariable( _
"QV7_Frame_BrickmouldorNailFinAnswer",RuleVariableTypes.ScriptQuestion,winProps.QV7_Frame_BrickmouldorNailFinAnswer,RuleSections.Frame, _
"Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""" OrElse CSRuleVariableValue(oRule,New RuleVariable( _
"QV7_Frame_BrickmouldorNailFinAnswer",RuleVariableTypes.ScriptQuestion,winProps.QV7_Frame_BrickmouldorNailFinAnswer,RuleSections.Frame, _
"Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""")) Then 
sBuffer = "1"

If ( FormatAsSingle( rc, iBuffer ) ) Then 
	If ( FormatAsSingle( sBuffer, iBuffer2 ) ) Then 
		iBuffer = iBuffer + iBuffer2
		rc = SingleToString( iBuffer )
	Else
		rc = sBuffer
	End If

ElseIf ( rc.Length = 0 ) Then
	rc = String.Format( m_sError, "87634", "add to" )
End If

AddHistoryLogEntryStandardValueRule( 87634, rc, AssemblyID, _
	InstructionID, PartID, -1, BomHistoryActions.Add, 
	BomHistoryTargets.PartQuantity, "1" )
End If

' Part 358 gets the slider horizontal length here. After this helper returns, the dispatcher may
' double it and always divides it by 12.
If (PartID = 358) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Horizontal Length")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	68279, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Horizontal Length"} )
End If

' Parts 438 and 487 take the interior horizontal capping length plus 0.0625; for example, 40
' becomes 40.0625.
If (PartID = 438 OrElse PartID = 487) Then 
sBuffer = GetOtherAssemblyInstructionValue(oAttributes,"Current Assembly","Slider Capping Length Horizontal Interior")
rc = sBuffer
AddHistoryLogEntryVirtualFunctionRule( _
	67793, rc, AssemblyID, InstructionID, PartID, -1, _
	BomHistoryActions.Initialize, _
	BomHistoryTargets.PartQuantity, _
	"Get Other Assembly Instruction Value",  _
	New String(){"Current Assembly","Slider Capping Length Horizontal Interior"} )
sBuffer = ".0625"

If ( FormatAsSingle( rc, iBuffer ) ) Then 
	If ( FormatAsSingle( sBuffer, iBuffer2 ) ) Then 
		iBuffer = iBuffer + iBuffer2
		rc = SingleToString( iBuffer )
	Else
		rc = sBuffer
	End If

ElseIf ( rc.Length = 0 ) Then
	rc = String.Format( m_sError, "70024", "add to" )
End If

AddHistoryLogEntryStandardValueRule( 70024, rc, AssemblyID, _
	InstructionID, PartID, -1, BomHistoryActions.Add, 
	BomHistoryTargets.PartQuantity, ".0625" )
End If

Return rc
End Function

End Class
