' Declares helper types nested in the partial class: enums classifying door and window structures
' and other options, a structure that measures the overall frame of a sidebend corner windowset, a
' parameter holder for shaping a mull between two windowsets, and list classes that group door
' call sizes by total size. The corner structure reads a windowset's dimensions, mulls and windows
' and adds its results to its own fields. Call-size data nests three levels deep:
' ConfigCallSizesList holds ConfigurationCallSizes, which holds DoorWFCallSize pairs of product
' type and answer.
Imports System.Text
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region "Custom Types"
    ''' <summary>
    ''' ErrorOrSomethingElse is zero, so an unset value of this enum falls into that case; the
    ''' window kinds continue the numbering after the five door kinds.
    ''' </summary>
    Private Enum DoorProductStructure
        ErrorOrSomethingElse = 0
        Door = 1
        Sidelite = 2
        DoorSidelite = 3
        SideliteDoor = 4
        SideliteDoorSidelite = 5

        'These are grouped here for implementation simplicity.
        SingleWindow = 6
        MultiWideWindows = 7
        GardenWindow = 8
        MultiHighWindows = 9

    End Enum

    ''' <summary>
    ''' A value type whose fields start at zero and are only raised or set by the calculations, so
    ''' callers should start from a fresh value; for any configuration other than SidebendCorner
    ''' both fields stay as they were.
    ''' </summary>
    Private Structure CornerUnitOverallSizeValues
        Public OverallFrameWidth As Single
        Public OverallFrameHeight As Single

        Public Sub CalculateOverallSizeValues(ByVal SourceWindowset As AWindowset)
            CalculateOverallFrameWidth(SourceWindowset)
            CalculateOverallFrameHeight(SourceWindowset)
        End Sub

        Private Sub CalculateOverallFrameWidth(ByVal SourceWindowset As AWindowset)
            ' Width is the sum of both side widths and the first mull answered as an angled mull,
            ' e.g. sides 30 and 20 with a mull value of 4 give 54; if no mull qualifies, the width
            ' is left unchanged.
            If SourceWindowset.ProductConfiguration <> ProductConfigurations.SidebendCorner Then Return
            Dim oSideWidthD1 = SourceWindowset.Dimensions("Side 1 Width")
            Dim oSideWidthD2 = SourceWindowset.Dimensions("Side 2 Width")
            For Each windowsetMull As Mull In SourceWindowset.mulls
                Dim questionMullAngleType = windowsetMull.Questions("Mull Angle Type")
                ' The question and its answer are checked for Nothing before the backend name is
                ' read, so mulls without this question are skipped.
                If questionMullAngleType IsNot Nothing AndAlso questionMullAngleType.CurrentAnswer IsNot Nothing AndAlso questionMullAngleType.CurrentAnswerBackendName = "Angled Mull" Then
                    OverallFrameWidth = oSideWidthD1.Value + oSideWidthD2.Value + windowsetMull.Value
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Height is the running maximum of every window height and, for shapes other than
        ''' RegularZeroDegree, of qualifying mull heights, e.g. windows of 40 and 48 with a shaped
        ''' mull of 52 give 52. The maximum starts from the current field value.
        ''' </summary>
        Private Sub CalculateOverallFrameHeight(ByVal SourceWindowset As AWindowset)
            If SourceWindowset Is Nothing OrElse SourceWindowset.ProductConfiguration <> ProductConfigurations.SidebendCorner Then Return
            For Each window As AWindow In SourceWindowset.Windows
                If window.Height > OverallFrameHeight Then OverallFrameHeight = window.Height
                For Each windowMull As Mull In window.RightMulls
                    ' Only right mulls that also belong to the windowset's own mull collection are
                    ' considered.
                    If SourceWindowset.mulls.Contains(windowMull) Then
                        Select Case SourceWindowset.Shape
                            ' Zero-degree shapes take no action here, so their mull heights never
                            ' raise the overall height.
                            Case WindowTypes.RegularZeroDegree
                            Case Else
                                If windowMull.Height > OverallFrameHeight Then
                                    ' A taller mull counts only when it has a shape.
                                    If windowMull.GetShape IsNot Nothing Then OverallFrameHeight = windowMull.Height
                                End If
                        End Select
                    End If
                Next
            Next
        End Sub
    End Structure

    Public Enum SourceSashSplitDimension
        Height
        ShortSide
    End Enum


    ''' <summary>
    ''' This class provides the parameters necessary to specify shaping of a window width mull
    ''' between two windows (the angle of the mull in relation to the angles of the windows,
    ''' plus other required parameters).
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ShapeMullParameters

        ''' <summary>
        ''' Single.MinValue marks each tolerance as unset; the getters return a built-in default for
        ''' any negative stored value, so setting a negative value also restores the default.
        ''' </summary>
        Private _angletol As Single = Single.MinValue
        Private _RadiusTolerance As Single = Single.MinValue

        Public Property AngleTolerance() As Single
            Get
                If _angletol < 0 Then Return 0.008726646F
                Return _angletol
            End Get
            Set(ByVal Value As Single)
                _angletol = Value
            End Set
        End Property

        Public Property RadiusTolerance() As Single
            Get
                If _RadiusTolerance < 0 Then Return 0.015625F
                Return _RadiusTolerance
            End Get
            Set(ByVal Value As Single)
                _RadiusTolerance = Value
            End Set
        End Property

        ''' <summary>
        ''' Valid once the mull and both windowsets are assigned; the two Y end positions are not
        ''' checked.
        ''' </summary>
        Public Overloads ReadOnly Property AreParametersValid() As Boolean
            Get
                If oVMull IsNot Nothing AndAlso oLeftWS IsNot Nothing AndAlso _
                   oRightWS IsNot Nothing Then Return True Else Return False
            End Get
        End Property

        ''' <summary>
        ''' With this constructor the public fields stay empty and AreParametersValid is False until
        ''' the mull and both windowsets are assigned.
        ''' </summary>
        Public Sub New()

            'Create an object of type ShapeMullParameters.

        End Sub

        Public Sub New(ByVal _oVMull As Mull, ByVal _oLeftWS As AWindowset, _
                       ByVal _oRightWS As AWindowset, ByVal _fLeftEndY As Single, ByVal _fRightEndY As Single)

            'sets mull as vmull
            oVMull = _oVMull
            'sets Left Windowset
            oLeftWS = _oLeftWS
            'Sets Right Windowset 
            oRightWS = _oRightWS
            'sets position of left windowset's mull end on common screen y axis
            fLeftEndY = _fLeftEndY
            'sets position of right windowset's mull end on common screen y axis
            fRightEndY = _fRightEndY

        End Sub

        Public oVMull As Mull
        Public oLeftWS As AWindowset
        Public oRightWS As AWindowset
        Public fLeftEndY As Single
        Public fRightEndY As Single

    End Class

    ''' <summary>
    ''' The negative values mark states where no opening type was chosen, keeping them apart from
    ''' the two real choices at 0 and 1.
    ''' </summary>
    Private Enum InStoreWF_CustomOpeningTypes
        Disabled = -2
        Unanswered = -1
        CustomSidelite = 0
        CustomMull = 1
    End Enum

    Public Enum MullShapingPosition
        None = 0
        Left = 1
        Middle = 2
        Right = 3
    End Enum

#End Region

#Region "Private Classes"

    ''' <summary>
    ''' List of configuration call sizes where each item has a unique size
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ConfigCallSizesList
        Inherits List(Of ConfigurationCallSizes)

        ''' <summary>
        ''' Returns a new list holding entries whose total lies within minVal to maxVal inclusive;
        ''' e.g. with 60 to 72, totals of 58, 64 and 72 keep 64 and 72. A Nothing or blank door
        ''' answer disables the door filter; otherwise an entry must contain an equal call size.
        ''' </summary>
        Public Function GetValidSizes(ByVal maxVal As Single, ByVal minVal As Single, ByVal doorCallSize As Answer) As ConfigCallSizesList
            Dim rval As New ConfigCallSizesList
            For Each callSizes As ConfigurationCallSizes In Me
                If callSizes.TotalSize >= minVal AndAlso callSizes.TotalSize <= maxVal Then
                    If doorCallSize IsNot Nothing Then
                        If doorCallSize.IsBlankAnswer OrElse callSizes.ContainsCallSize(doorCallSize) Then rval.Add(callSizes)
                    Else
                        rval.Add(callSizes)
                    End If
                End If
            Next
            Return rval
        End Function

        ''' <summary>
        ''' Merges matching answers from every entry in first-seen order, skipping any answer the
        ''' result already contains.
        ''' </summary>
        Public Function GetAnswersByProductType(ByVal productType As ProductTypes) As AnswerList
            Dim rval As New AnswerList
            For Each callSizes As ConfigurationCallSizes In Me
                For Each callAnswer As Answer In callSizes.GetAnswersByProductType(productType)
                    If Not rval.Contains(callAnswer) Then rval.Add(callAnswer)
                Next
            Next
            Return rval
        End Function

        ''' <summary>
        ''' Produces one line per entry, its total size, a colon, and that entry's report, ending
        ''' with a CRLF.
        ''' </summary>
        Public Function GenerateReport() As String
            Dim rval As New StringBuilder
            For Each configSizes As ConfigurationCallSizes In Me
                rval.AppendFormat("{0} : {1}{2}", configSizes.TotalSize, configSizes.GenerateReport, vbCrLf)
            Next
            Return rval.ToString
        End Function

    End Class

    ''' <summary>
    ''' List of door webframe call sizes for a single total size
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ConfigurationCallSizes
        Inherits List(Of DoorWFCallSize)

        ''' <summary>
        ''' Recomputed on each read as the sum of every call size's FloatValue; an empty list gives
        ''' 0, and sizes 36 and 12 give 48.
        ''' </summary>
        Public ReadOnly Property TotalSize() As Single
            Get
                Dim rval As Single = 0
                For Each doorCallsize As DoorWFCallSize In Me
                    rval += doorCallsize.CallSize.FloatValue
                Next
                Return rval
            End Get
        End Property

        Public Function ContainsCallSize(ByVal callAnswer As Answer) As Boolean
            For Each callsizeInfo As DoorWFCallSize In Me
                ' Matching relies on Answer.Equals, so the result depends on how answers compare.
                If callsizeInfo.CallSize.Equals(callAnswer) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same search as the overload above, but only entries of the given product type can match.
        ''' </summary>
        Public Function ContainsCallSize(ByVal productType As ProductTypes, ByVal callAnswer As Answer) As Boolean
            For Each callsizeInfo As DoorWFCallSize In Me
                If Not callsizeInfo.ProductType = productType Then Continue For
                If callsizeInfo.CallSize.Equals(callAnswer) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Collects each distinct call size of one product type in list order.
        ''' </summary>
        Public Function GetAnswersByProductType(ByVal productType As ProductTypes) As AnswerList
            Dim rval As New AnswerList
            For Each callSizeInfo As DoorWFCallSize In Me
                If callSizeInfo.ProductType <> productType Then Continue For
                If Not rval.Contains(callSizeInfo.CallSize) Then rval.Add(callSizeInfo.CallSize)
            Next
            Return rval
        End Function

        Public Function GenerateReport() As String
            Dim rval As New StringBuilder
            For Each callSizeInfo As DoorWFCallSize In Me
                ' Every pair, including the last, is followed by a tab, so the text ends with a
                ' tab.
                rval.AppendFormat("{0} - {1}{2}", callSizeInfo.ProductType.ToString, callSizeInfo.CallSize.BackendName, vbTab)
            Next
            Return rval.ToString
        End Function
    End Class

    ''' <summary>
    ''' Pairs one product type with the answer chosen as its call size; both fields are public and
    ''' can be changed after construction.
    ''' </summary>
    Private Class DoorWFCallSize
        Public ProductType As ProductTypes
        Public CallSize As Answer
        Sub New(ByVal callProductType As ProductTypes, ByVal callAnswer As Answer)
            Me.ProductType = callProductType
            Me.CallSize = callAnswer
        End Sub

        Public Function GenerateReport() As String
            ' Unlike the list reports, this uses the detailed answer report rather than just the
            ' backend name.
            Return ProductType.ToString & " : " & SharedLibrary.StatusReportingHelpers.GenerateDetailedAnswerReport(CallSize)
        End Function
    End Class


#End Region

#Region "DP Filter"
    ''' <summary>
    ''' Members carry implicit values from 0 for Width up to 14 for HeadAnchors in declaration
    ''' order, so inserting a member shifts every later value.
    ''' </summary>
    Public Enum DPFilterRecordAttributes
        'this enum should have a value for every column in the dbo.DPFilter table
        Width
        Height
        GlazingMethod
        GlassType
        LiteThickness
        MeetingRailType
        SillType
        Tapcon
        SMS
        QtyOfAnchors
        AvgAnchorSpacing
        RequiredAnchors
        HSAnchors
        JambAnchors
        HeadAnchors
    End Enum


#End Region
End Class
