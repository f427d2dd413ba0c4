' Keeps a window unit's image adorners in step with its drawing parameters, and maps standard
' window questions onto drawing parameters. IsSyncRequiredForImages maps each string-valued image
' parameter for this unit's slab to an adorner key and works out the target image path,
' rotate-flip and color matrix. It collects only the adorners that differ into syncImages, and
' SyncFromAssignedImages later applies that list, so the check must run before the sync. Each new
' image adorner triggers UpdateImageDrawOrder, which sorts the keys with ImageSort and gives
' consecutive layer draw orders. Surround adorners on the frame, and on the parent of the first
' frame, are synced only through the first unit of that frame.
Option Strict On
Option Explicit On

Imports WeltaRia.Data
Imports Drawing = System.Drawing

''' <summary>
''' Base for EDS drawing parametric units: subclasses supply SlabNumber, which picks the "Slab n
''' ..." parameters this unit owns, and may override SyncStandardQuestionsToDrawingParams.
''' </summary>
Public MustInherit Class AEdsAdp
    Inherits AAdvacnedDrawingParametric
#Region "Declares"
    ' Adorners prefix
    Protected Const AdornerKeyPrefix As String = "EdsImages:"

    ' Adorner key
    Protected Const SlabAdornerFormat = "{0}Slab Image"
    ''' <summary>
    ''' {0} is the key prefix and {1} the glass index taken from the parameter name, e.g.
    ''' "EdsImages:Glass 3 Image".
    ''' </summary>
    Protected Const GlassAdornerFormat = "{0}Glass {1} Image"
    Protected Const DetailAdornerFormat = "{0}Detail {1} Image"
    Protected Const BehindAdornerFormat = "{0}Behind {1} Image"

    ' Image flip parameters format
    Protected Const RotateFlipAllFormat = "Slab {0} Image Rotate Flip All"
    ''' <summary>
    ''' GetAdornerKey swaps the trailing "Image Name" of an image parameter for this text (or the
    ''' color matrix text below) to find its companion parameters.
    ''' </summary>
    Protected Const RotateFlipParameter = "Image Rotate Flip"
    Protected Const ColorMatrixParameter = "Image Color Matrix"

    ''' <summary>
    ''' In each pattern group 1 is the slab number, checked against SlabNumber, and group 2 is the
    ''' glass, detail or behind index used in the adorner key.
    ''' </summary>
    Protected Structure ImageRegex
        Public Const SlabImagePattern = "^Slab (\d+) Image Name$"
        Public Const GlassImagePattern = "^Slab (\d+) Glass (\d+) Image Name$"
        Public Const DetailImagePattern = "^Slab (\d+) Detail (\d+) Image Name$"
        Public Const BehindImagePattern = "^Slab (\d+) Behind (\d+) Image Name$"
        Public Const ImageName = "Image Name$"
        ''' <summary>
        ''' Anchored only at the end, so any name ending in "Image Name", "Image Color Matrix",
        ''' "Image Rotate Flip" or "Image Rotate Flip All" counts, whatever its start.
        ''' </summary>
        Public Const ImageParameters = "(?:Image (?:Color Matrix|Name|Rotate Flip(?: All)?))$"
    End Structure


    ''' <summary>
    '''  Nested class that implements a comparer to sort image key in eds system
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ImageSort
        Implements IComparer(Of String)

        ''' <summary>
        ''' Regex patterns for the four key kinds, built once per comparer from the same formats
        ''' used to create the keys.
        ''' </summary>
        Private slabPattern As String = Nothing
        Private glassPattern As String = Nothing
        Private detalPattern As String = Nothing
        Private behindPattern As String = Nothing

        ''' <summary>
        ''' Scratch state reused by every call of the private Compare overload; result is likewise
        ''' shared between steps of the public Compare.
        ''' </summary>
        Private xmatch As Text.RegularExpressions.Match = Nothing
        Private ymatch As Text.RegularExpressions.Match = Nothing
        Private result As Integer?

        ''' <summary>
        ''' The prefix must be the one the keys were built with, or no pattern matches and every
        ''' pair falls through to ordinal string order.
        ''' </summary>
        Public Sub New(ByVal prefix As String)
            ' Patterns are built from the same formats as the keys. With the "EdsImages:"
            ' prefix this gives "^EdsImages:Slab Image$" and "^EdsImages:Glass (\d+) Image$".
            slabPattern = "^" & String.Format(SlabAdornerFormat, prefix) & "$"
            glassPattern = "^" & String.Format(GlassAdornerFormat, prefix, "(\d+)") & "$"
            detalPattern = "^" & String.Format(DetailAdornerFormat, prefix, "(\d+)") & "$"
            behindPattern = "^" & String.Format(BehindAdornerFormat, prefix, "(\d+)") & "$"
        End Sub
        ''' <summary>
        ''' Resulting order is: behind images, then the slab image, then detail images, then glass
        ''' images, then any other key alphabetically; within one kind keys sort by their numeric
        ''' index.
        ''' </summary>
        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            If x = y Then
                Return 0
            End If

            ' By definition, behind should go first each directions else will generate 
            ' wrong render
            result = Compare(x, y, behindPattern)
            ' A null result means neither key is a behind image, so the next kind is tried.
            If result.HasValue Then
                Return result.Value
            End If

            ' Otherwise, put slab always for first
            If Text.RegularExpressions.Regex.IsMatch(x, slabPattern) Then
                Return -1
            ElseIf Text.RegularExpressions.Regex.IsMatch(y, slabPattern) Then
                Return 1
            End If

            ' Unless, we put detail and glass after for generate correct render
            result = Compare(x, y, detalPattern)
            If result.HasValue Then
                Return result.Value
            End If

            ' Reached only when neither key is behind, slab or detail, so a detail key has already
            ' been placed before any glass key.
            result = Compare(x, y, glassPattern)
            If result.HasValue Then
                Return result.Value
            End If

            ' In other, we do alphabetic sorts
            Return x.CompareTo(y)
        End Function
        ''' <summary>
        ''' Compare x with y
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <param name="pattern"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Compare(ByVal x As String, ByVal y As String, ByVal pattern As String) As Integer?

            ' Indexes compare as integers, not text, so "Glass 10 Image" sorts after "Glass 2
            ' Image" (2 < 10), whereas plain string order would put it first.
            xmatch = Text.RegularExpressions.Regex.Match(x, pattern)
            ymatch = Text.RegularExpressions.Regex.Match(y, pattern)

            ' A key matching the pattern goes before one that does not; Nothing tells the caller
            ' to try the next pattern.
            If xmatch.Success AndAlso ymatch.Success Then
                ' Both key are matched, try compare index
                Return CInt(xmatch.Groups.Item(1).Value).CompareTo(CInt(ymatch.Groups.Item(1).Value))
            ElseIf xmatch.Success Then
                ' X matched but not Y, so it must go before
                Return -1

            ElseIf ymatch.Success Then
                ' Y matched but not X, so it must go before
                Return 1
            Else
                ' No match
                Return Nothing
            End If
        End Function
    End Class
    ''' <summary>Eds sync key</summary>
    Protected Structure EdsSyncKey
        ''' <summary>
        ''' Property names passed to IsSyncRequiredForDrawing and SyncFromAssignedDrawing; "Eds
        ''' Images" selects the image path handled in this class.
        ''' </summary>
        Public Const Images As String = "Eds Images"
        Public Const SurroundAdorners As String = "Surround Adorners"
    End Structure

    ''' <summary>
    ''' Keys of StandardQuestionsToName; FindStandardQuestion resolves a member to a question by
    ''' trying that member's question names in order.
    ''' </summary>
    Protected Enum StandardQuestion

        NominalWidth

        NominalHeight

        NominalWidthOffset

        NominalHeightOffset

        PrefitLeft

        PrefitRight

        PrefitTop

        PrefitBottom

        CutDownLeft

        CutDownRight

        CutDownTop

        CutDownBottom

        TransomWidth

        TransomHeight

        TransomCustomWidth

        TransomCustomHeight

        TransomShoulderHeight

        IntermediateItemWidth

        TransomNominalGlassWidth

        TransomNominalGlassHeight

        TransomNominalWidthOffset

        TransomNominalHeightOffset

        TransomUseNominalSize
    End Enum


#End Region
#Region "Constructor"
    Public Sub New()
        ' With history on, SyncFromAssignedImages writes a log entry for each changed image path,
        ' flip or color matrix.
        HistoryEnabled = True
    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' Backing store only; this class never reads it.
    ''' </summary>
    Private mDrawingParametricParameters As ParametricParameterList = Nothing

    ''' <summary>
    ''' Set by an ADP to its children.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Property DrawingParametersCache As ParametricParameterList
        Get
            Return mDrawingParametricParameters
        End Get
        Set(ByVal value As ParametricParameterList)
            mDrawingParametricParameters = value
        End Set
    End Property

    ''' <summary>
    ''' User Image path
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property ImageRelativePath() As String
        Get
            ' Filled by ResetPropertyBindings from the data access layer; passed to
            ' SharedLibrary.FormatImageFileString when building adorner image paths.
            Return (Me.mImagesRelativePath)
        End Get
    End Property
    Private mImagesRelativePath As String


    Private Shared ReadOnly Property StandardQuestionsToName() As IDictionary(Of StandardQuestion, String())
        Get
            Return dctStandardQuestionToName
        End Get
    End Property
    ''' <summary>
    ''' Every StandardQuestion member has an entry. Only the two nominal size members list real
    ''' question names, tried in the order shown; each other member maps to a one-element array
    ''' holding Nothing.
    ''' </summary>
    Private Shared ReadOnly dctStandardQuestionToName As Dictionary(Of StandardQuestion, String()) _
        = New Dictionary(Of StandardQuestion, String())() From {
                {StandardQuestion.NominalWidth, (From n As String In (New List(Of String) From {"Rough Opening Width", "Customer Nominal Width"})
                                                Where Not String.IsNullOrWhiteSpace(n)).ToArray()},
                {StandardQuestion.NominalHeight, (From n As String In (New List(Of String) From {"Rough Opening Height", "Customer Nominal Height"})
                                                Where Not String.IsNullOrWhiteSpace(n)).ToArray()},
                {StandardQuestion.NominalWidthOffset, {Nothing}},
                {StandardQuestion.NominalHeightOffset, {Nothing}},
                {StandardQuestion.PrefitLeft, {Nothing}},
                {StandardQuestion.PrefitRight, {Nothing}},
                {StandardQuestion.PrefitTop, {Nothing}},
                {StandardQuestion.PrefitBottom, {Nothing}},
                {StandardQuestion.CutDownLeft, {Nothing}},
                {StandardQuestion.CutDownRight, {Nothing}},
                {StandardQuestion.CutDownTop, {Nothing}},
                {StandardQuestion.CutDownBottom, {Nothing}},
                {StandardQuestion.TransomWidth, {Nothing}},
                {StandardQuestion.TransomHeight, {Nothing}},
                {StandardQuestion.TransomCustomHeight, {Nothing}},
                {StandardQuestion.TransomCustomWidth, {Nothing}},
                {StandardQuestion.TransomShoulderHeight, {Nothing}},
                {StandardQuestion.IntermediateItemWidth, {Nothing}},
                {StandardQuestion.TransomNominalGlassWidth, {Nothing}},
                {StandardQuestion.TransomNominalGlassHeight, {Nothing}},
                {StandardQuestion.TransomNominalWidthOffset, {Nothing}},
                {StandardQuestion.TransomNominalHeightOffset, {Nothing}},
                {StandardQuestion.TransomUseNominalSize, {Nothing}}}


#End Region

#Region "Method"
    Protected Overrides Sub ResetPropertyBindings()
        ' The base rebinding runs first, so the callout entries it adds are then removed and
        ' callout dimensions are not bound to properties here.
        MyBase.ResetPropertyBindings()

        If PropertyToDimension.ContainsKey("CalloutWidth") Then
            PropertyToDimension.Remove("CalloutWidth")
        End If

        If PropertyToDimension.ContainsKey("CalloutHeight") Then
            PropertyToDimension.Remove("CalloutHeight")
        End If

        ' When no data access object is available, the image path from the previous reset is kept.
        Dim da As IDataAccess = GetDataAccess()

        If da IsNot Nothing Then
            mImagesRelativePath = da.ConfiguratorImagesRelativePath
        End If
    End Sub
    Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As Dimension)
        MyBase.FilterAssignedDimension(SourceDimension)

        ' BOH and transom cut dimensions are hidden; callout, aperture and glass size dimensions
        ' are locked against editing.
        Select Case SourceDimension.MeasurementKind
            Case MeasurementTypes.BOHHeight, MeasurementTypes.BOHWidth
                SourceDimension.Visible = False
                Exit Select
            Case MeasurementTypes.CalloutWidth
                ' The callout width is split by product type only when the parent windowset and
                ' this window are both present; the dimension is locked either way.
                If (Me.ParentADP IsNot Nothing AndAlso Me.ParentADP.AssignedWindowset IsNot Nothing) AndAlso Me.AssignedWindow IsNot Nothing Then
                    SharedLibrary.QnAHelpers.SplitDimensionByProductType(Me.ParentADP.AssignedWindowset, Me.AssignedWindow, MeasurementTypes.CalloutWidth)
                End If
                SourceDimension.Locked = True
                Exit Select
            Case MeasurementTypes.CalloutHeight, MeasurementTypes.ApertureWidth, MeasurementTypes.ApertureHeight, MeasurementTypes.TormevoGlassSize
                SourceDimension.Locked = True
                Exit Select
            Case MeasurementTypes.TransomCutDimension
                SourceDimension.Visible = False
                Exit Select
        End Select
    End Sub
    ''' <summary>
    ''' Searches only when the assigned item is a window; any other assigned type returns Nothing.
    ''' </summary>
    Protected Function FindStandardQuestion(ByVal questionToFind As StandardQuestion, Optional ByVal searchParent As Boolean = False) As Question
        Select Case Me.AssignedType
            Case ADPAssignedItemTypes.Window
                Dim Feedback As Question = Nothing
                ' For NominalWidth this tries "Rough Opening Width" and then "Customer Nominal
                ' Width"; the first question found wins.
                For Each possibleQ As String In StandardQuestionsToName(questionToFind)
                    Feedback = Me.FindStandardQuestion(possibleQ, Me.AssignedWindow, searchParent)
                    If Feedback IsNot Nothing Then Return Feedback
                Next possibleQ
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks only in the assigned window itself, never its parents, since searchParent defaults to
    ''' False.
    ''' </summary>
    Private Function FindStandardQuestion(ByVal questionToFind As String, Optional ByVal searchParent As Boolean = False) As Question
        Select Case Me.AssignedType
            Case ADPAssignedItemTypes.Window
                Return Me.FindStandardQuestion(questionToFind, Me.AssignedWindow, searchParent)
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Walks up ParentWindow one level per call until the question is found or a window is Nothing;
    ''' without searchParent only the given window is checked.
    ''' </summary>
    Private Function FindStandardQuestion(ByVal questionToFind As String, ByVal unit As AWindow, Optional ByVal searchParent As Boolean = False) As Question
        If unit Is Nothing Then Return Nothing
        Dim Feedback As Question = unit.QuestionGroups.FindQuestion(questionToFind)
        If Feedback IsNot Nothing Then Return Feedback
        If searchParent Then Return Me.FindStandardQuestion(questionToFind, unit.ParentWindow, searchParent)
        Return Nothing
    End Function

    Protected Overrides Function GetDrawingInfoRequestArgs() As RequestDrawingInfoEventArgs
        Dim dInfo As DrawingInformation = Nothing
        ' The drawing info request uses the main window of the assigned window; when there is
        ' none, the base request is returned instead.
        Dim unit As AWindow = SharedLibrary.GetMainWindow(AssignedWindow)
        If unit IsNot Nothing Then
            dInfo.ProductType = unit.ProductType
            dInfo.Shape = unit.Shape

            Return New RequestDrawingInfoEventArgs(unit, dInfo)
        End If

        Return MyBase.GetDrawingInfoRequestArgs()
    End Function

    Public Overrides Function DrawAdorners() As System.Collections.ArrayList
        ' The hook runs before the base draws, so adorners it changes are drawn in their new
        ' state.
        OnBeforeDrawAdorners()
        Return MyBase.DrawAdorners()
    End Function

    ''' <summary>
    ''' Check if a parameter is a image parameter
    ''' </summary>
    ''' <param name="param">Parameter to check</param>
    ''' <returns>True if param is an image parameter</returns>
    ''' <remarks></remarks>
    Private Function IsImageParameter(ByVal param As ParametricParameter) As Boolean
        'Criteria to return true
        ' - Parameter name in format xxxx (image name|image flip|flip|image color matrix)
        ' - Value type is String
        Return (param.ValueType = ParametricParameter.ValueTypes.[String]) AndAlso Text.RegularExpressions.Regex.IsMatch(param.Name, ImageRegex.ImageParameters)
    End Function

    ''' <summary>
    ''' Return all the ImageAdorners's in the dictionary adorners (must start with prefix)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ImageAdorners() As IReadOnlyDictionary(Of String, ImageAdorner)
        Get
            ' Keys with the prefix whose value is not an ImageAdorner still appear, with a Nothing
            ' value, because of the TryCast.
            Return Adorners.Where(Function(s) CType(s, KeyValuePair(Of String, AADPAdorner)).Key.StartsWith(AdornerKeyPrefix)). _
                ToDictionary( _
                    Function(dict) CType(dict, KeyValuePair(Of String, AADPAdorner)).Key, _
                    Function(dict) TryCast(CType(dict, KeyValuePair(Of String, AADPAdorner)).Value, ImageAdorner))
        End Get
    End Property

    ''' <summary>The Sheet/Slab number for current ADP</summary>
    ''' <value>The Sheet/Slab id for current ADP</value>
    ''' <remarks>Must be overriden in children classes</remarks>
    Protected Overridable ReadOnly Property SlabNumber As Integer
        Get
            ' With this default only parameters named "Slab 0 ..." are matched to this unit's
            ' image adorners.
            Return 0
        End Get
    End Property

    Protected Overrides Function IsSyncRequiredForDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList) As Boolean
        Select Case propertyName
            Case EdsSyncKey.Images
                ' Only string parameters with image-style names reach the image check; that check
                ' also fills the list that SyncFromAssignedDrawing later applies.
                Return Me.IsSyncRequiredForImages(parameters.FindAll(AddressOf Me.IsImageParameter))
            Case Else
                Return MyBase.IsSyncRequiredForDrawing(propertyName, parameters)
        End Select
    End Function

    Friend Shared Function IsFirstUnitInFrame(ByVal unit As AEdsAdp, ByVal frame As EdsFrameAdp) As Boolean
        ' Both arguments are checked because of Or; a Nothing unit or frame is treated as not
        ' first.
        If unit Is Nothing Or frame Is Nothing Then
            Return False
        End If

        ' True only when the unit is the very same object as the frame's first unit; an empty
        ' frame gives False.
        If frame.Units.Count = 0 OrElse frame.Units.Item(0) IsNot unit Then
            Return False
        End If

        Return True

    End Function

    Friend Shared Function IsFirstUnitInSystem(ByVal unit As AEdsAdp, ByVal frame As EdsFrameAdp) As Boolean
        If Not IsFirstUnitInFrame(unit, frame) Then
            Return False
        End If

        ' The frame must also be its parent's first frame, and the parent must exist.
        If frame.ParentADP Is Nothing OrElse frame IsNot frame.ParentADP.FirstFrameAdp Then
            Return False
        End If

        Return True
    End Function

    Protected Function IsSyncRequiredForSurroundAdorners(ByVal unit As AEdsAdp, ByVal frame As EdsFrameAdp, ByVal parameters As ParametricParameterList) As Boolean
        Dim isSyncRequired As Boolean = False

        ' Units other than the first in a frame never report surround changes, so each frame's
        ' surrounds are checked once.
        If IsFirstUnitInFrame(unit, frame) Then

            isSyncRequired = Me.IsSyncRequiredForSurroundAdorners(frame.Adorners, parameters)

            If IsFirstUnitInSystem(unit, frame) Then
                ' Or (not OrElse) makes sure the parent's surround adorners are also checked even
                ' when the frame already needs a sync.
                isSyncRequired = Me.IsSyncRequiredForSurroundAdorners(frame.ParentADP.Adorners, parameters) Or isSyncRequired
            End If

        End If

        Return isSyncRequired
    End Function

    Protected Function IsSyncRequiredForSurroundAdorners(ByVal adorners As Dictionary(Of String, AADPAdorner), ByVal parameters As ParametricParameterList) As Boolean
        Dim isSyncRequired As Boolean = False

        For Each adornerKvp As KeyValuePair(Of String, AADPAdorner) In adorners
            Dim surround As SurroundAdorner = TryCast(adornerKvp.Value, SurroundAdorner)
            If surround IsNot Nothing Then
                ' Each surround adorner is asked, even after one has already reported a change,
                ' because IsSyncRequired is the left operand.
                isSyncRequired = ((surround.IsSyncRequired(parameters) = True) OrElse (isSyncRequired = True))
            End If
        Next

        Return isSyncRequired
    End Function

    Protected Sub SyncSurroundAdorners(ByVal unit As AEdsAdp, ByVal frame As EdsFrameAdp, ByVal parameters As ParametricParameterList)

        ' Same gating as the matching IsSyncRequiredForSurroundAdorners overload, so syncs happen
        ' only where the check could report a change.
        If IsFirstUnitInFrame(unit, frame) Then

            Me.SyncSurroundAdorners(frame.Adorners, parameters)

            If IsFirstUnitInSystem(unit, frame) Then
                Me.SyncSurroundAdorners(frame.ParentADP.Adorners, parameters)
            End If

        End If
    End Sub

    Protected Sub SyncSurroundAdorners(ByVal adorners As Dictionary(Of String, AADPAdorner), ByVal parameters As ParametricParameterList)
        For Each adornerKvp As KeyValuePair(Of String, AADPAdorner) In adorners
            Dim surround As SurroundAdorner = TryCast(adornerKvp.Value, SurroundAdorner)
            If surround IsNot Nothing Then
                ' Adorners that are not SurroundAdorner are skipped.
                surround.SyncFromDrawingParameters(parameters)
            End If
        Next

    End Sub

    Protected Overrides Sub SyncFromAssignedDrawing(ByVal propertyName As String, ByVal parameters As ParametricParameterList)
        Select Case propertyName
            Case EdsSyncKey.Images
                ' The parameters argument is not used; the images come from syncImages, built by
                ' IsSyncRequiredForImages beforehand.
                Me.SyncFromAssignedImages()

            Case Else
                MyBase.SyncFromAssignedDrawing(propertyName, parameters)

        End Select
    End Sub
    Public Overridable Sub SyncStandardQuestionsToDrawingParams(ByRef drawingInfo As WeltaRia.PKLibrary.DrawingInformation)
        'this should be overridden in the child class
    End Sub
    ''' <summary>
    ''' Each dictionary key is a question name and each tuple pairs a drawing parameter name with a
    ''' flag: True writes the float answer, False the string answer.
    ''' </summary>
    Protected Friend Sub SyncQuestionsToDrawingParams(ByRef drawingInfo As WeltaRia.PKLibrary.DrawingInformation, ByVal questionsToParams As Dictionary(Of String, List(Of Tuple(Of String, Boolean))))

        If questionsToParams IsNot Nothing Then

            For Each entry As KeyValuePair(Of String, List(Of Tuple(Of String, Boolean))) In questionsToParams

                ' The question is looked up only in the assigned window, not its parents; missing
                ' or unanswered questions leave drawingInfo unchanged.
                Dim q As Question = FindStandardQuestion(entry.Key)
                If q IsNot Nothing AndAlso Not q.IsNotAnswered() Then
                    For Each paramName As Tuple(Of String, Boolean) In entry.Value
                        If paramName.Item2 Then
                            drawingInfo.Parameters.AddOrSetValue(paramName.Item1, q.CurrentFloatValue)
                        Else
                            drawingInfo.Parameters.AddOrSetValue(paramName.Item1, q.CurrentStringValue)
                        End If
                    Next

                End If
            Next
        End If
    End Sub
    Protected Sub AddFrameColorQuestionToParamName(ByVal questionNameToParamName As Dictionary(Of String, List(Of Tuple(Of String, Boolean))))

        Dim ParmList As New List(Of Tuple(Of String, Boolean))


        If Len(CStr(Nothing)) > 0 Then
            ParmList.Add(New Tuple(Of String, Boolean)("Frame Left Side Fill Color", False))
            ParmList.Add(New Tuple(Of String, Boolean)("Frame Right Side Fill Color", False))
            ParmList.Add(New Tuple(Of String, Boolean)("Frame Head Fill Color", False))
            ParmList.Add(New Tuple(Of String, Boolean)("Frame Sill Fill Color", False))

            questionNameToParamName(Nothing) = ParmList
        End If
    End Sub


    ''' <summary>
    ''' Pending adorner updates: adorner, new image path, rotate-flip and color matrix; written by
    ''' IsSyncRequiredForImages and cleared by SyncFromAssignedImages.
    ''' </summary>
    Private syncImages As List(Of Tuple(Of ImageAdorner, String, Drawing.RotateFlipType, String))

    Private Function IsSyncRequiredForImages(ByVal [params] As ParametricParameterList) As Boolean
        ' The list is rebuilt on every check, so only the changes from the latest check are
        ' applied.
        syncImages = New List(Of Tuple(Of ImageAdorner, String, Drawing.RotateFlipType, String))

        ' If there is existing image adorner not in the image parameters, then sync is required
        ' -- Clear image name, flip set to none, and color matrix set to 0
        ' For image parameters, if its corresponding adorner exists, and any of part is changed
        ' -- change image path / set flip / apply color matrix
        Dim removeList As List(Of ImageAdorner) = New List(Of ImageAdorner)(Me.ImageAdorners.Values)

        ' If slab of this unit is flip and the image adorner inside this unit should be flipped also.
        Dim rotateFlip As Drawing.RotateFlipType
        ' A slab-wide value parsed from "Slab {n} Image Rotate Flip All" is applied to every image
        ' of this slab.
        Dim hasSlabFlip As Boolean = [Enum].TryParse([params].GetStringValue(String.Format(RotateFlipAllFormat, Me.SlabNumber), ""), rotateFlip)

        ' Calling GetImageAdorner creates and registers an adorner for any image parameter that
        ' does not have one yet.
        For Each parm As ParametricParameter In CType([params], IEnumerable)
            Dim adornerKey As Tuple(Of String, String, String) = GetAdornerKey(parm.Name)

            If adornerKey IsNot Nothing Then
                ' removeList keeps only adorners with no matching parameter in this call; every
                ' adorner found here is taken out of it.
                Dim adorner As ImageAdorner = GetImageAdorner(adornerKey.Item1)

                If adorner IsNot Nothing Then
                    ' Image adorner is defined from param, remove it from remove list
                    removeList.Remove(adorner)

                    Dim imagePath As String = SharedLibrary.FormatImageFileString(parm.StringValue, Me.ImageRelativePath)

                    ' If no slab flip, then get rotate flip setting
                    ' Note: image can overriden slab flip, i.e. Image could flip vertical only in a slab that being flipped
                    If Not hasSlabFlip AndAlso Not [Enum].TryParse([params].GetStringValue(adornerKey.Item2, ""), rotateFlip) Then
                        ' With a slab flip, the per-image flip parameter is not read at all;
                        ' without one, a missing or unparsable value falls back to no rotate or
                        ' flip.
                        rotateFlip = Drawing.RotateFlipType.RotateNoneFlipNone
                    End If

                    ' A missing color matrix parameter gives an empty string, which is then
                    ' compared with the adorner's current value.
                    Dim colorMatrix As String = [params].GetStringValue(adornerKey.Item3, "")

                    ' Check if any of part is changed
                    Dim isSyncRequired As Boolean = ((adorner.DrawingSettings.ImagePath <> imagePath) OrElse _
                                                     (adorner.DrawingSettings.RotateFlip <> rotateFlip) OrElse _
                                                     (adorner.DrawingSettings.ColorMatrix <> colorMatrix))

                    ' Only adorners whose path, flip or matrix differs are queued, so an unchanged
                    ' image adds nothing to the list.
                    If isSyncRequired Then
                        syncImages.Add(New Tuple(Of ImageAdorner, String, Drawing.RotateFlipType, String)( _
                            adorner, imagePath, rotateFlip, colorMatrix))
                    End If
                End If
            End If
        Next

        ' Clear all the images that is not being removed
        For Each adorner As ImageAdorner In removeList
            ' Adorners without a parameter are queued for clearing only when they still show an
            ' image, so already-cleared ones do not force a sync.
            If adorner.DrawingSettings.ImagePath <> String.Empty Then
                syncImages.Add(New Tuple(Of ImageAdorner, String, Drawing.RotateFlipType, String)( _
                            adorner, String.Empty, Drawing.RotateFlipType.RotateNoneFlipNone, Nothing))
            End If
        Next
        ' True when at least one adorner must change; this result decides whether
        ' SyncFromAssignedImages will run.
        Return (syncImages.Count > 0)
    End Function

    ''' <summary>
    ''' Caches GetAdornerKey results by parameter name, including Nothing for names that are not
    ''' this slab's image names; a cached entry keeps the SlabNumber used on the first lookup.
    ''' </summary>
    Protected parameterNameToKeyFlipParamNameCache As Dictionary(Of String, Tuple(Of String, String, String)) = New Dictionary(Of String, Tuple(Of String, String, String))()
    Protected Function GetAdornerKey(ByVal parameterName As String) As Tuple(Of String, String, String)
        Dim adornerKey As String = Nothing
        Dim result As Tuple(Of String, String, String) = Nothing

        ' A cache hit skips all regex work; misses are added at the end, so each name is parsed
        ' only once per instance.
        If Me.parameterNameToKeyFlipParamNameCache.TryGetValue(parameterName, result) Then
            Return result
        End If

        ' Parameter is slab image name
        Dim keyMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(parameterName, ImageRegex.SlabImagePattern)

        ' Patterns are tried in the order slab, glass, detail, behind, and the first one that
        ' matches with a slab number equal to SlabNumber sets the key.
        If keyMatch.Success AndAlso CInt(keyMatch.Groups.Item(1).Value) = Me.SlabNumber Then
            adornerKey = String.Format(SlabAdornerFormat, AdornerKeyPrefix)
        End If

        'If slab key is null or empty then mean it is not slab image name
        If String.IsNullOrEmpty(adornerKey) Then
            ' Parameter is glass image name
            keyMatch = System.Text.RegularExpressions.Regex.Match(parameterName, ImageRegex.GlassImagePattern)

            If keyMatch.Success AndAlso CInt(keyMatch.Groups.Item(1).Value) = Me.SlabNumber Then
                adornerKey = String.Format(GlassAdornerFormat, AdornerKeyPrefix, keyMatch.Groups.Item(2).Value)
            End If
        End If

        'If adorner key has not determined, then compare to other
        If String.IsNullOrEmpty(adornerKey) Then
            ' Parameter is detail image name
            keyMatch = System.Text.RegularExpressions.Regex.Match(parameterName, ImageRegex.DetailImagePattern)

            If keyMatch.Success AndAlso CInt(keyMatch.Groups.Item(1).Value) = Me.SlabNumber Then
                adornerKey = String.Format(DetailAdornerFormat, AdornerKeyPrefix, keyMatch.Groups.Item(2).Value)
            End If
        End If


        'If adorner key has not determined, then compare to other
        If String.IsNullOrEmpty(adornerKey) Then
            ' Parameter is behind image name
            keyMatch = System.Text.RegularExpressions.Regex.Match(parameterName, ImageRegex.BehindImagePattern)

            If keyMatch.Success AndAlso CInt(keyMatch.Groups.Item(1).Value) = Me.SlabNumber Then
                adornerKey = String.Format(BehindAdornerFormat, AdornerKeyPrefix, keyMatch.Groups.Item(2).Value)
            End If
        End If

        ' Calculate rotate flip and color matrix parameter name
        If Not String.IsNullOrEmpty(adornerKey) Then
            ' For "Slab 2 Glass 3 Image Name" with SlabNumber 2 this gives ("EdsImages:Glass 3
            ' Image", "Slab 2 Glass 3 Image Rotate Flip", "Slab 2 Glass 3 Image Color Matrix").
            result = New Tuple(Of String, String, String)(adornerKey, _
                                                          Text.RegularExpressions.Regex.Replace(parameterName, ImageRegex.ImageName, RotateFlipParameter), _
                                                          Text.RegularExpressions.Regex.Replace(parameterName, ImageRegex.ImageName, ColorMatrixParameter))
        End If

        ' Add rather than an indexer is safe here because the cache was checked at the top of the
        ' method.
        Me.parameterNameToKeyFlipParamNameCache.Add(parameterName, result)

        Return result

    End Function

    Private Sub SyncFromAssignedImages()
        ' Sync image path, image flip and color matrix from sync image list

        For Each syncImage As Tuple(Of ImageAdorner, String, Drawing.RotateFlipType, String) In Me.syncImages

            ' Each changed part gets its own log entry under the adorner's layer name, written
            ' before the settings are overwritten.
            If Me.HistoryEnabled Then
                ' Image path is changed
                If syncImage.Item1.DrawingSettings.ImagePath <> syncImage.Item2 Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Nothing, syncImage.Item1.DrawingSettings.LayerName, syncImage.Item1.DrawingSettings.ImagePath, _
                                                       syncImage.Item2, "SyncFromAssignedImages"))
                End If

                ' Rotate flip is changes
                If syncImage.Item1.DrawingSettings.RotateFlip <> syncImage.Item3 Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Nothing, syncImage.Item1.DrawingSettings.LayerName, syncImage.Item1.DrawingSettings.RotateFlip.ToString(), _
                                                       syncImage.Item3.ToString(), "SyncFromAssignedImages"))
                End If

                ' Color matrix is changed
                If syncImage.Item1.DrawingSettings.ColorMatrix <> syncImage.Item4 Then
                    AddPkLogEntry(CreatePkLogSyncEntry(Nothing, syncImage.Item1.DrawingSettings.LayerName, syncImage.Item1.DrawingSettings.ColorMatrix, _
                                                       syncImage.Item4, "SyncFromAssignedImages"))
                End If
            End If

            ' Values are assigned even when equal, so a queued clear from removeList sets path
            ' empty, no flip and a Nothing matrix.
            syncImage.Item1.DrawingSettings.ImagePath = syncImage.Item2
            syncImage.Item1.DrawingSettings.RotateFlip = syncImage.Item3
            syncImage.Item1.DrawingSettings.ColorMatrix = syncImage.Item4
        Next

        ' Free the list, free the memory
        Me.syncImages = Nothing
    End Sub


    ''' <summary>
    ''' get the adorner with key in dictionary adorners
    ''' If it does not exist, then create and register a new one
    ''' </summary>
    ''' <param name="key">The adorner key</param>
    ''' <returns>An image adorner</returns>
    ''' <remarks></remarks>
    Protected Function GetImageAdorner(ByVal key As String) As ImageAdorner
        ' An existing key holding a non-image adorner is treated as missing and replaced by a new
        ' ImageAdorner.
        Dim adorner As AADPAdorner = Nothing
        Dim imgAdorner As ImageAdorner = Nothing

        If Me.Adorners.TryGetValue(key, adorner) Then
            imgAdorner = TryCast(adorner, ImageAdorner)
        End If

        If imgAdorner Is Nothing Then
            imgAdorner = New ImageAdorner(Me)
            ' The key must start with AdornerKeyPrefix; the layer name is the rest, e.g.
            ' "EdsImages:Glass 3 Image" becomes "Glass 3 Image".
            imgAdorner.DrawingSettings.LayerName = key.Substring(AdornerKeyPrefix.Length, key.Length - AdornerKeyPrefix.Length)
            ' The adorner is registered before reordering, so UpdateImageDrawOrder already
            ' includes it.
            Me.Adorners(key) = imgAdorner

            ' New image adorner is added, update the draw order for all image adorners
            Me.UpdateImageDrawOrder()
        End If

        Return imgAdorner
    End Function

    ''' <summary>
    ''' Update image draw order in memory.
    ''' (No assign to drawing, yet).
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateImageDrawOrder()
        ' The order is rebuilt across all image adorners each time, so adding one can shift the
        ' layer order of the others.
        Dim count As Integer = 0
        Dim adorner As AADPAdorner = Nothing

        ' ImageSort sets the order: behind, slab, detail, glass, then other keys.
        For Each key As String In (From kvp As KeyValuePair(Of String, ImageAdorner) In Me.ImageAdorners
                                   Select adornerKeyName = kvp.Key).OrderBy(Function(ky) ky, New ImageSort(AdornerKeyPrefix))
            If Adorners.TryGetValue(key, adorner) Then
                ' Orders start at 20 and increase by one, e.g. Behind 1, Slab, Glass 1 get 20, 21
                ' and 22.
                adorner.DrawingSettings.LayerDrawOrder = 20 + count
                count += 1
            End If
        Next
    End Sub
    ''' <summary>
    '''  Decide whether the slab requires fill or not.
    ''' </summary>
    ''' <returns>Return true if slab requires fill.</returns>
    ''' <remarks>
    ''' </remarks>
    Protected Friend Function ShouldSlabFill() As Boolean
        Dim adornerKey As AADPAdorner = Nothing

        ' Any image adorner with a non-blank path means the slab shows an image and is not filled;
        ' no adorners, or only blank paths, gives True.
        For Each imgAdorner As ImageAdorner In Me.ImageAdorners.Values
            If Not String.IsNullOrWhiteSpace(imgAdorner.DrawingSettings.ImagePath) Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        ' The same empty string is returned for every combination of ForStandard and ForHashCode.
        Return String.Empty
    End Function
#End Region
End Class
