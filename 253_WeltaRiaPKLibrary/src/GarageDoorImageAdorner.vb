' Places one image on a garage door panel and draws it from a path resolved against the panel's
' image folder. Recalculate uses the Position value in ImageLocation and two offsets to set the
' adorner's origin inside the adorned parametric's bounds, then hands off to the base
' recalculation. DrawMeLayers swaps in a formatted image path and the Position's rotate/flip only
' while the base draws, then restores the stored path. Position parses and prints a compact
' section/panel/anchor/rotation code, and its equality, hash and text form all use the same five
' fields.
Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions
Imports WeltaRia

Public Class GarageDoorImageAdorner
    Inherits AADPAdorner

#Region "public members"

    ''' <summary>
    ''' Offsets are measured inward from the anchored edge for Right/Top, and toward positive
    ''' coordinates for Left/Bottom/Center.
    ''' </summary>
    Private _yOffset As Double
    Private _xOffset As Double
    Private _location As Position
    Private _imageRelativePath As String

#End Region

#Region "construtor"

    ''' <summary>
    ''' The image folder is read from the adorned parametric once, here, and never refreshed. The
    ''' shape is fixed to a rectangle and not derived automatically, so Width and Height must be set
    ''' from outside.
    ''' </summary>
    Public Sub New(adp As AGarageDoorParametric)
        MyBase.New(adp)

        _imageRelativePath = adp.ImageRelativePath

        Shape = ExtendedShapes.Rectangle
        AutoCalculateShape = False

        With DrawingSettings
            .DrawImage = True
            .PrimesColor = NonCS_CommonConstants.GarageDoorLineDefaultColor
            .UseAssignedWindowNameForLayerName = False
        End With

    End Sub

#End Region

#Region "public properties"

    Public Property YOffset As Double
        Get
            Return _yOffset
        End Get
        Set(value As Double)
            _yOffset = value
        End Set
    End Property

    Public Property XOffset As Double
        Get
            Return _xOffset
        End Get
        Set(value As Double)
            _xOffset = value
        End Set
    End Property

    Public Property ImageLocation As Position
        Get
            Return _location
        End Get
        Set(value As Position)
            _location = value
        End Set
    End Property

    Public ReadOnly Property ImageRelativePath As String
        Get
            Return _imageRelativePath
        End Get

    End Property
#End Region

#Region "public functions"

    ''' <summary>
    ''' With the panel spanning X 0..100, Width 20 and XOffset 5: Right gives 100-20-5=75, Center
    ''' gives 0+50-10+5=45, and Left or any other value gives 0+5=5. The Y axis follows the same
    ''' scheme with Top, Center and Bottom. StartX and StartY are set before the base call so that
    ''' the base works from the new origin.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        Select Case ImageLocation.HorizontalOnPanel
            Case HorizontalLocation.Right
                StartX = AdorningADP.EndX - Width - XOffset
            Case HorizontalLocation.Center
                StartX = AdorningADP.StartX + (AdorningADP.Width / 2) - (Width / 2) + XOffset
            Case Else
                StartX = AdorningADP.StartX + XOffset
        End Select

        Select Case ImageLocation.VerticalOnPanel
            Case VerticalLocation.Top
                StartY = AdorningADP.EndY - Height - YOffset
            Case VerticalLocation.Center
                StartY = AdorningADP.StartY + (AdorningADP.Height / 2) - (Height / 2) + YOffset
            Case Else
                StartY = AdorningADP.StartY + YOffset
        End Select

        MyBase.Recalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
    End Sub

    ''' <summary>
    ''' A blank stored path draws nothing and returns an empty list.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        If String.IsNullOrWhiteSpace(DrawingSettings.ImagePath) Then
            Return New ArrayList
        End If
        Dim imgDirectory As String
        Dim imgPath As String = DrawingSettings.ImagePath
        Dim imgRelPath As String = String.Empty

        imgDirectory = Nothing
        If Not String.IsNullOrEmpty(imgDirectory) Then
            imgRelPath = imgDirectory
        End If
        ' The formatted path is written into DrawingSettings only for the base call and the
        ' original is put back afterwards. Without that restore, each draw would format an already
        ' formatted path again.
        DrawingSettings.RotateFlip = ImageLocation.RotateFlip
        DrawingSettings.ImagePath = SharedLibrary.FormatImageFileString(Path.Combine(imgRelPath, DrawingSettings.ImagePath), ImageRelativePath)
        Dim retVal = MyBase.DrawMeLayers(oALLayers)
        DrawingSettings.ImagePath = imgPath

        Return retVal
    End Function
#End Region

#Region "overridden methods"

    Protected Overrides Function GetClonedInstance(SourceAdorningADP As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        Dim CASToReturn = New GarageDoorImageAdorner(TryCast(SourceAdorningADP, AGarageDoorParametric))
        Return CASToReturn
    End Function

#End Region

#Region "Nested types"

    Public Enum HorizontalLocation
        Left
        Center
        Right
    End Enum

    Public Enum VerticalLocation
        Bottom
        Center
        Top
    End Enum

    Public Structure Position
        Implements IEquatable(Of Position)

#Region "public constants"

        ''' <summary>
        ''' Matches codes such as "S1P2RT-Rotate90FlipNone": section digits, panel digits, L/C/R,
        ''' T/C/B, and an optional rotation after a dash. Surrounding whitespace is allowed.
        ''' </summary>
        Const Pattern = "^\s*S(\d+)P(\d+)([LCR])([TCB])\s*(?:-(\S*)\s*)?$"

#End Region

#Region "public members"

        Public ReadOnly SectionNumber As Integer
        Public ReadOnly PanelNumber As Integer

        Public ReadOnly HorizontalOnPanel As HorizontalLocation
        Public ReadOnly VerticalOnPanel As VerticalLocation

        Public ReadOnly RotateFlip As Drawing.RotateFlipType

#End Region

#Region "properties"
        ''' <summary>
        '''  an empty value that should never represent a usable location
        ''' </summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                ' A string that fails to match leaves every field at its default, and ParseList
                ' relies on this check to drop such entries.
                Return Me.Equals(Nothing)
            End Get
        End Property


#End Region

#Region "constructors"
        ''' <summary>
        ''' The input is upper-cased before matching, so "s1p2rt" is accepted. The rotation is
        ''' parsed ignoring case, so the upper-cased name still resolves, and numeric text such as
        ''' "1" from ToString also parses. A missing or unknown rotation falls back to
        ''' RotateNoneFlipNone. Digit runs are converted to Integer implicitly, so a value beyond
        ''' Integer's range throws.
        ''' </summary>
        Public Sub New(value As String)
            Dim m = Regex.Match(value.ToUpperInvariant, Pattern)
            If m.Success Then
                SectionNumber = m.Groups(1).Value
                PanelNumber = m.Groups(2).Value

                Select Case m.Groups(3).Value
                    Case "C"
                        HorizontalOnPanel = HorizontalLocation.Center
                    Case "R"
                        HorizontalOnPanel = HorizontalLocation.Right
                    Case Else
                        HorizontalOnPanel = HorizontalLocation.Left
                End Select

                Select Case m.Groups(4).Value
                    Case "C"
                        VerticalOnPanel = VerticalLocation.Center
                    Case "T"
                        VerticalOnPanel = VerticalLocation.Top
                    Case Else
                        VerticalOnPanel = VerticalLocation.Bottom
                End Select

                If m.Groups.Count > 5 Then
                    If Not [Enum].TryParse(m.Groups(5).Value, True, RotateFlip) Then
                        RotateFlip = RotateFlipType.RotateNoneFlipNone
                    End If
                End If
            End If
        End Sub
#End Region

#Region "functions"

        ''' <summary>
        ''' Splits on commas, so "S1P1LB,S1P2RT" yields two positions, and entries that do not parse
        ''' are skipped.
        ''' </summary>
        Public Shared Function ParseList(value As String) As IEnumerable(Of Position)
            Dim l As New List(Of Position)
            For Each s In value.Split(",")
                Dim p As New Position(s)
                If Not p.IsEmpty Then
                    l.Add(p)
                End If
            Next
            Return l
        End Function
#End Region

#Region "overridden methods"

        Public Overloads Function Equals(other As Position) As Boolean Implements IEquatable(Of Position).Equals
            If Me.SectionNumber <> other.SectionNumber _
                OrElse Me.PanelNumber <> other.PanelNumber _
                OrElse Me.HorizontalOnPanel <> other.HorizontalOnPanel _
                OrElse Me.VerticalOnPanel <> other.VerticalOnPanel _
                OrElse Me.RotateFlip <> other.RotateFlip _
            Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            If obj Is Nothing Then Return False
            If obj.GetType IsNot Me.GetType Then Return False
            Return Equals(DirectCast(obj, Position))
        End Function

        Public Shared Operator =(lhs As Position, rhs As Position) As Boolean
            Return lhs.Equals(rhs)
        End Operator

        Public Shared Operator <>(lhs As Position, rhs As Position) As Boolean
            Return Not lhs.Equals(rhs)
        End Operator

        ''' <summary>
        ''' Hashing the ToString text stays consistent with Equals, because the text covers all five
        ''' compared fields.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Me.ToString.GetHashCode
        End Function

        ''' <summary>
        ''' Produces the form the constructor parses back: Left/Top becomes "L"/"T", and the
        ''' rotation is written as its number, e.g. "S1P2RT-0".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Concat(
                "S",
                SectionNumber.ToString,
                "P",
                PanelNumber.ToString,
                HorizontalOnPanel.ToString.Substring(0, 1),
                VerticalOnPanel.ToString.Substring(0, 1),
                "-",
                CInt(RotateFlip))
        End Function

#End Region

    End Structure

#End Region


End Class
