' Computes a total bill-of-materials weight, evaluates a small rule table, looks up glass
' price-book attributes, formats fractions, rewrites part codes containing parentheses, and
' declares the grille bar, notch, drawing-dimension and custom-slab types. The weight calculation
' collects every window's multilevel BOM parts into PartCodeValueListClass, fetches their item
' weights in one SQL query, writes each weight back and sums weight times quantity into
' common.Weight. Rule holds an ordered list of value definitions; NewRule turns a comma-separated
' condition string into one predicate per definition, and GetValue returns the value of the first
' stored rule whose predicates all match a dictionary keyed by those definitions. Both glass
' lookups build a code with GenerateGlassLookupCode and query the attributes table through
' PKDataAccess; they return False or 0 on an empty code, no rows or any exception.
Option Explicit On 

Imports System.Data.SqlClient
'KBMOD-35
Imports System.Text.RegularExpressions

Partial Public Class BillOfMaterials : Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Walks every window set and window, gathers non-labour part codes and quantities, reads each
    ''' code's weight from ItemMasters, and stores the sum of weight times quantity in common.Weight
    ''' as a Single.
    ''' </summary>
    Private Sub CalculateTotalBOMWeight(ByRef common As MIREVELCommon)
        ' Weight is cleared first and only set at the end, so any exception along the way, which
        ' the empty Catch swallows, leaves it at 0.
        common.Weight = 0F
        Dim cn As SqlConnection = Nothing
        Try
            Dim cp As PartCodeValueListClass
            cp = New PartCodeValueListClass
            Dim w As AWindowset
            For Each w In common.WindowSets
                Dim win As AWindow
                For Each win In w.Windows
                    Dim mulbomlist As MultilevelBomList
                    ' Each window's multilevel BOM list comes from CreateMLBList, so the weight
                    ' covers every part that list reports for every window.
                    mulbomlist = CreateMLBList(win)
                    Dim mulbom As MultilevelBom
                    For Each mulbom In mulbomlist

                        Dim pt As MultilevelBomPart
                        For Each pt In mulbom.Parts
                            ' The comparison upper-cases the ID, so "Labour" and "labour" are
                            ' skipped as well; labour lines carry no item weight.
                            If Not pt.ID.ToUpper = "LABOUR" Then
                                ' Entries go into a list, not a keyed set, so a code appearing in
                                ' several BOMs is added once per appearance, each with its own
                                ' quantity.
                                cp.Add(pt.ID, pt.Value)
                            End If
                        Next

                    Next
                Next
            Next

            Dim ptstr As String

            ' Produces a comma-separated list of quoted codes, for example 'A1','B''2' for codes
            ' A1 and B'2. With no non-labour parts the list is empty, the query text ends in IN
            ' (), and the resulting SQL error falls into the Catch.
            ptstr = cp.getPartsListAsStringFormattedForSQL

            Dim sqlstr As String
            ' DISTINCT returns each code once even though the list may repeat it; SetWeight then
            ' applies that one weight to every matching entry.
            sqlstr = "SELECT DISTINCT Code, Weight FROM ItemMasters WHERE Code IN (" & ptstr & ")"

            Dim strCenterpointCnn As String

            strCenterpointCnn = CType(Me.ParadigmPlusAppConfig, ParadigmPlusAppConfig).CenterpointConnectionString

            ' When the configured connection string contains this marker text, a fixed connection
            ' string replaces it for the rest of this call.
            If strCenterpointCnn.ToUpper.Contains("WTSTEST") Then
                strCenterpointCnn = "server=10.12.23.22\fenmero;uid=SampleUser;pwd=YOUR_PASSWORD;database=StandardFENMERO"
            End If

            cn = New SqlConnection(strCenterpointCnn)
            cn.Open()

            Dim sqlC As SqlCommand
            sqlC = New SqlCommand(sqlstr, cn)
            Dim paramTable As DataSet = New DataSet

            Dim par As SqlDataAdapter
            par = New SqlDataAdapter(sqlC)
            par.Fill(paramTable)

            Dim dt As DataTable = Nothing

            ' Fill normally creates one table; the checks just keep dt Nothing if it did not,
            ' which leaves Weight at 0.
            If (Not paramTable Is Nothing) AndAlso paramTable.Tables.Count > 0 Then
                dt = paramTable.Tables(0)
            End If

            If Not dt Is Nothing Then
                Dim dr As DataRow
                For Each dr In dt.Rows
                    ' Column 0 is Code and column 1 is Weight, in the SELECT order. A NULL weight
                    ' makes CDbl throw, so the whole result falls into the Catch and Weight stays
                    ' 0.
                    cp.SetWeight(CStr(dr(0)), CDbl(dr(1)))
                Next
                ' Codes with no ItemMasters row keep weight 0 and add nothing. For example, code P
                ' with quantity 2 listed twice at weight 1.5 contributes 1.5*2 + 1.5*2 = 6.
                common.Weight = CSng(cp.ComputeTotalWeight)
            End If


        Catch ex As Exception

        Finally
            ' The connection is closed and disposed only if it reached the Open state; a failure
            ' before or during Open leaves nothing to close.
            If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then
                cn.Close()
                cn.Dispose()
                cn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A named lookup table: an ordered list of value definitions and a set of rules, each rule
    ''' mapping one predicate per definition to a result string.
    ''' </summary>
    Private Class Rule
        Public Structure RuleValueDefinition
            Public Name As String
            Public Location As String
            Public Range As Boolean

            ''' <summary>
            ''' The parameters are ByRef only by declaration; the values are copied into the
            ''' structure's fields.
            ''' </summary>
            Public Sub New(ByRef Name As String, ByRef Location As String, ByRef Range As Boolean)
                Me.Name = Name
                Me.Location = Location
                Me.Range = Range
            End Sub
        End Structure

        ''' <summary>
        ''' Matches a numeric input against a low-high pair parsed from text or given directly.
        ''' </summary>
        Private Class RangePredicate
            Implements IRulePredicate
            Private m_sLow As Single
            Private m_sHigh As Single
            Private m_bHasValue As Boolean = False
            Private m_oRuleValue As RuleValueDefinition
            Public ReadOnly Property RuleValueDefinition() As RuleValueDefinition Implements IRulePredicate.RuleValueDefinition
                Get
                    Return m_oRuleValue
                End Get
            End Property

            ''' <summary>
            ''' "10-20" gives low 10 and high 20. "1-2-3" uses only 1 and 2. "-5-10" splits into "",
            ''' "5", "10", and the empty first part fails to parse. On any parse failure m_bHasValue
            ''' stays False, the definition stays at its default, and the predicate never matches.
            ''' </summary>
            Public Sub New(ByVal RangeString As String, ByRef Rule As RuleValueDefinition)
                Dim Vals() As String = RangeString.Split(New Char() {"-"c})

                If Vals.Length > 1 Then
                    Dim Low As Single
                    Dim High As Single
                    If Single.TryParse(Vals(0), Low) AndAlso _
                       Single.TryParse(Vals(1), High) Then
                        m_oRuleValue = Rule
                        m_sLow = Low
                        m_sHigh = High
                        Me.m_bHasValue = True
                    End If
                End If
            End Sub

            Public Sub New(ByVal Low As Single, ByVal High As Single, ByRef Rule As RuleValueDefinition)
                m_sLow = Low
                m_sHigh = High
                m_oRuleValue = Rule
                Me.m_bHasValue = True
            End Sub

            ''' <summary>
            ''' The lower bound is exclusive and the upper bound inclusive. For 10-20, an input of
            ''' 10 fails, while 10.5 and 20 match; non-numeric input never matches.
            ''' </summary>
            Public Function DoesMatch(ByVal Match As String) As Boolean Implements IRulePredicate.DoesMatch
                Dim Val As Single
                If m_bHasValue AndAlso Single.TryParse(Match, Val) Then
                    If m_sLow < Val AndAlso Val <= m_sHigh Then
                        Return True
                    Else
                        Return False
                    End If
                End If
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Matches a text input by equality with a reference string.
        ''' </summary>
        Private Class ValuePredicate
            Implements IRulePredicate
            Private m_oRuleValue As RuleValueDefinition
            Private m_sReference As String
            Public ReadOnly Property RuleValueDefinition() As RuleValueDefinition Implements IRulePredicate.RuleValueDefinition
                Get
                    Return Me.m_oRuleValue
                End Get
            End Property
            Public ReadOnly Property ReferenceValue() As String
                Get
                    Return Me.m_sReference
                End Get
            End Property

            Public Sub New(ByVal Reference As String, ByRef Rule As RuleValueDefinition)
                m_oRuleValue = Rule
                ' The reference is trimmed once here; DoesMatch trims the input, so surrounding
                ' spaces on either side are ignored.
                m_sReference = Reference.Trim
            End Sub

            Public Function DoesMatch(ByVal Match As String) As Boolean Implements IRulePredicate.DoesMatch
                ' Case is ignored, so "Yes" matches a reference of "YES".
                Return (Match.Trim.Equals(Me.m_sReference, StringComparison.OrdinalIgnoreCase))
            End Function
        End Class

        ''' <summary>
        ''' One rule's predicates, keyed by the value definition each one tests.
        ''' </summary>
        Public Class PredicateCollection
            Private m_oPredicates As Generic.Dictionary(Of RuleValueDefinition, IRulePredicate)

            Public ReadOnly Property Count() As Integer
                Get
                    Return m_oPredicates.Count
                End Get
            End Property

            Public Sub New()
                m_oPredicates = New Generic.Dictionary(Of RuleValueDefinition, IRulePredicate)()
            End Sub

            ''' <summary>
            ''' The key is the RuleValueDefinition structure, which compares by its field values. A
            ''' second predicate whose definition has the same name, location and range flag is
            ''' silently dropped.
            ''' </summary>
            Public Sub Add(ByRef predicate As IRulePredicate)
                If Not m_oPredicates.ContainsKey(predicate.RuleValueDefinition) Then
                    m_oPredicates.Add(predicate.RuleValueDefinition, predicate)
                End If
            End Sub

            ''' <summary>
            ''' Succeeds only if every stored predicate finds its definition in Match and accepts
            ''' that value. A missing key fails the rule, while extra keys in Match are ignored.
            ''' </summary>
            Public Function DoesMatch(ByRef Match As Generic.Dictionary(Of Rule.RuleValueDefinition, String)) As Boolean
                For Each Value As RuleValueDefinition In Me.m_oPredicates.Keys
                    If Not Match.ContainsKey(Value) Then
                        Return False
                    End If
                    If Not Me.m_oPredicates(Value).DoesMatch(Match(Value)) Then
                        Return False
                    End If
                Next
                Return True
            End Function


        End Class

        ''' <summary>
        ''' Order matters: NewRule pairs the i-th comma-separated condition with the i-th definition
        ''' here, so definitions must be added before any rules.
        ''' </summary>
        Private m_oDefinition As New Generic.List(Of RuleValueDefinition)
        Private m_sRuleName As String
        ''' <summary>
        ''' PredicateCollection does not override equality, so each NewRule call adds its own key
        ''' even when two rules have identical conditions.
        ''' </summary>
        Private m_oRules As New Generic.Dictionary(Of PredicateCollection, String)

        Public ReadOnly Property Definition() As Generic.List(Of RuleValueDefinition)
            Get
                Return m_oDefinition
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return Me.m_sRuleName
            End Get
        End Property

        Public Sub New(ByVal Name As String)
            m_sRuleName = Name
        End Sub

        Public Sub AddRuleValueDefinition(ByRef Name As String, ByRef Location As String, ByRef IsRange As Boolean)
            Me.m_oDefinition.Add(New RuleValueDefinition(Name, Location, IsRange))
        End Sub

        Public Sub AddRuleValueDefinition(ByRef RuleVal As RuleValueDefinition)
            AddRuleValueDefinition(RuleVal.Name, RuleVal.Location, RuleVal.Range)
        End Sub

        ''' <summary>
        ''' For example, with definitions (Width, range) and (Colour, value), the conditions
        ''' "10-20,White" with value "X" add a rule that returns X for a width in (10, 20] and the
        ''' colour white.
        ''' </summary>
        Public Sub NewRule(ByVal Conditions As String, ByVal Value As String)
            Dim allConditions() As String
            Dim Rule As New PredicateCollection()
            allConditions = Conditions.Split(New Char() {","c})

            ' If the number of conditions differs from the number of definitions, no predicates
            ' are created, the collection stays empty, and the rule is not stored.
            If allConditions.Length = m_oDefinition.Count Then
                For i As Integer = 0 To m_oDefinition.Count - 1
                    With m_oDefinition(i)
                        If .Range Then
                            Rule.Add(New RangePredicate(allConditions(i), m_oDefinition(i)))
                        Else
                            Rule.Add(New ValuePredicate(allConditions(i), m_oDefinition(i)))
                        End If
                    End With
                Next
            End If
            ' Empty rules are never stored. An empty collection would match any input in GetValue.
            If Rule.Count > 0 Then
                Me.Rules.Add(Rule, Value)
            End If
        End Sub

        Public ReadOnly Property Rules() As Generic.Dictionary(Of PredicateCollection, String)
            Get
                Return m_oRules
            End Get
        End Property

        ''' <summary>
        ''' Checks the rules in the dictionary's enumeration order and returns the value of the
        ''' first match, or Nothing when no rule matches.
        ''' </summary>
        Public Function GetValue(ByRef Match As Generic.Dictionary(Of RuleValueDefinition, String)) As String
            For Each Rule As PredicateCollection In Me.m_oRules.Keys
                If Rule.DoesMatch(Match) Then
                    Return Me.m_oRules(Rule)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The contract both predicate kinds share: a test on one string value and the definition
        ''' it belongs to, which PredicateCollection uses as its key.
        ''' </summary>
        Public Interface IRulePredicate
            Function DoesMatch(ByVal Match As String) As Boolean
            ReadOnly Property RuleValueDefinition() As RuleValueDefinition


        End Interface

    End Class


    ''' <summary>
    ''' Both adjustments are fixed constants, in Single, returned to callers.
    ''' </summary>
    Private Function HingedHOAVerticalAdjustment() As Single
        Return 0.0125F
    End Function
    Private Function HingedHOAHorizontalAdjustment() As Single
        Return 0.0F
    End Function
    'KBMOD-35 Add a method to retrieve the glass mouldings flag from glass price book
    Private Function IsGlassMouldingIncluded(ByRef window As WeltaRia.Window) As Object

        ' Returns a Boolean boxed as Object. It stays False for an empty lookup code, when no
        ' attribute row is found, or when the query throws.
        Dim GlassMouldingIncluded As Boolean = False
        'Return with GlassMouldingIncluded flag set to false if no glass price book
        Dim GlassLookupCode As String = GenerateGlassLookupCode(window)
        ' With no lookup code there is no price-book entry to read, so no query is run.
        If GlassLookupCode.Length > 0 Then
            'Fix SQL injection vulnerability - 05-28-2010
            Dim strSQL As String = "SELECT attrvalue" & " FROM attributes" & " WHERE GroupID = 584" & " AND Attr1 = '" & GlassLookupCode.Replace("'", "''") & "'"
            ' Doubling single quotes in the lookup code keeps it inside the SQL string literal.
            ' The group ID is a fixed number in the query text.
            Try
                Dim Data As New PKDataAccess(Me)
                Dim dt As DataTable = Nothing
                Dim ds As DataSet = Data.ExecuteQuery(strSQL)
                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                End If

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim dr As DataRow
                    For Each dr In dt.Rows
                        ' Any row whose value starts with Y, in either case, sets the flag. It is
                        ' never cleared again, so one Y among several rows is enough.
                        If dr.Item(0).ToString().ToUpper().StartsWith("Y") Then
                            GlassMouldingIncluded = True
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
        End If
        Return GlassMouldingIncluded
    End Function

    '''''''''''''''''''''KBMOD-134 start'''''''''''''''''''''''
    Private Function GetNonQuickShipDecliteCost(ByRef ow As Window) As Double
        ' Returns 0 for an empty lookup code, no rows, or a query or conversion failure. Otherwise
        ' it returns the first |-separated segment of attr3 from the last row read.
        Dim decliteCost As Double = 0.0
        Dim GlassLookupCode As String = GenerateGlassLookupCode(ow)
        ' The attribute group comes from RunGlassPricingGetTableByPriceBook for this window, so
        ' the table searched depends on the window's price book.
        If GlassLookupCode.Length > 0 Then
            'Fix SQL injection vulnerability - 05-28-2010
            Dim strSQL As String = "SELECT attr3" & " FROM attributes" & " WHERE GroupID = " & RunGlassPricingGetTableByPriceBook(ow) & " AND Attr1 = '" & GlassLookupCode.Replace("'", "''") & "'"
            Try
                Dim Data As New PKDataAccess(Me)
                Dim dt As DataTable = Nothing
                Dim ds As DataSet = Data.ExecuteQuery(strSQL)
                If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                End If

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim dr As DataRow
                    For Each dr In dt.Rows
                        ' For example, an attr3 value of "12.5|x" gives 12.5. A non-numeric first
                        ' segment makes CDbl throw, and the cost keeps whatever an earlier row
                        ' set.
                        Dim dimensions() As String = Split(dr.Item(0).ToString(), "|")
                        decliteCost = CDbl(dimensions(0).ToString())
                    Next
                End If
            Catch ex As Exception

            End Try
        End If
        Return decliteCost
    End Function
    '''''''''''''''''''''KBMOD-134 end'''''''''''''''''''''''''

    'Converts a decimal to a fraction by the required precision.
    <Obsolete("Use SharedFunctions.dec2frac instead.")> _
    Private Function dec2frac(ByVal dec As Single, ByVal precision As Single) As String
        ' The sign is dropped, so -1.5 and 1.5 give the same text. The value is first rounded
        ' through Round to the requested precision.
        dec = Math.Abs(dec)
        Dim whole, fraction As Single
        Dim denomenator, numerator, gcd As Double
        Dim pow, current As Int32
        Dim strReturn As String = ""
        dec = Round(dec, precision, RoundingDirections.Nearest)
        whole = CType(Math.Floor(dec), Single)
        fraction = dec - whole

        'determine neccessary fraction length:

        If fraction = 0 Then
            ' Whole numbers come back with no fraction part, for example 3 gives "3".
            Return whole.ToString
        End If

        pow = 0
        ' Shifts the decimal point until the fraction is integral and counts the shifts. For
        ' example, 0.75 becomes 75 with pow 2, which gives a denominator of 100.
        While fraction Mod 1 <> 0
            fraction *= 10
            pow += 1
        End While

        numerator = fraction
        denomenator = 10 ^ pow

        'determine neccessary gcd
        gcd = 0
        ' Keeps the largest value up to the denominator that divides both parts; for 75/100 that
        ' is 25.
        For current = 0 To denomenator
            If numerator Mod current = 0 And denomenator Mod current = 0 Then
                gcd = current
            End If
        Next
        If gcd = 0 Then ' numerator or denominator = 0
            Return ""
        End If

        ' Reducing by the common divisor turns 75/100 into 3/4, so an input of 2.75 returns "2
        ' 3/4".
        numerator = numerator / gcd
        denomenator = denomenator / gcd

        'create the fraction string:
        If whole = 0 Then
            ' No whole number, print fraction only:
            strReturn = numerator.ToString & "/" & denomenator.ToString
        Else
            ' Whole number found, print it:
            strReturn = whole.ToString & " " & numerator.ToString & "/" & denomenator.ToString
        End If

        Return strReturn

    End Function

    <Obsolete("This feature shall no longer be used.")> _
    Private Sub ValidateParenthesisCodes(ByRef window As Window)
        ' For each part ID containing a parenthesis that CheckIfTrackpointPartExists does not
        ' recognise, the ID is rewritten in place on the BOM part.
        Dim mbl As MultilevelBomList

        mbl = CreateMLBList(window)
        Try
            Dim mb As MultilevelBom
            For Each mb In mbl
                'parse the parts list first, before I rip the variables out...
                Dim pmb As MultilevelBomPart
                For Each pmb In mb.Parts
                    Dim tempstr As String
                    ' Turning every ")" into "(" lets one split separate the prefix, the bracketed
                    ' text and the suffix.
                    tempstr = pmb.ID.Replace(")", "(")
                    If tempstr.Contains("(") Then
                        If CheckIfTrackpointPartExists(pmb.ID, False, True, False) = False Then
                            'assume we mean code prefix...
                            Dim tempar As Array
                            tempar = tempstr.Split("(")
                            ' For example, "AB(12)CD" becomes "AB(12(CD", splits into AB, 12 and
                            ' CD, and is rewritten as "AB___CD". An ID with fewer than two
                            ' parentheses throws here, and the Catch ends processing of all
                            ' remaining parts.
                            tempstr = tempar(0) + "___" + tempar(2)
                            pmb.ID = tempstr

                        End If
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Orders notch locations by Length only, in the direction SortOrder sets.
    ''' </summary>
    Public Class NotchCompare
        Implements IComparer(Of NotchLocation)

        Private _sortOrder As eSortOrder
        Public Property SortOrder() As eSortOrder
            Get
                Return _sortOrder
            End Get
            Set(ByVal Value As eSortOrder)
                _sortOrder = Value
            End Set
        End Property
        Public Sub New()
            Me.New(eSortOrder.Ascending)
        End Sub
        Public Sub New(ByVal sortOrder As eSortOrder)
            Me._sortOrder = sortOrder
        End Sub
        Public Function Compare(ByVal x As NotchLocation, ByVal y As NotchLocation) As Integer Implements IComparer(Of NotchLocation).Compare
            ' Nothing sorts before any notch, and two Nothing entries count as equal.
            If x Is Nothing AndAlso y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return -1
            ElseIf y Is Nothing Then
                Return 1
            End If

            Dim notchLength1 As Single
            Dim notchlength2 As Single

            notchLength1 = x.Length
            notchlength2 = y.Length

            ' With SortOrder None every pair counts as equal. For lengths 3 and 5, Ascending
            ' returns -1 and Descending returns 1.
            If Me.SortOrder = eSortOrder.None OrElse notchLength1 = notchlength2 Then
                Return 0
            Else
                If notchLength1 > notchlength2 Then
                    If Me.SortOrder = eSortOrder.Ascending Then
                        Return 1
                    Else
                        Return -1
                    End If
                Else
                    If Me.SortOrder = eSortOrder.Ascending Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' One grille bar's cut data: angles, radii, end points, type, thickness and the notches cut
    ''' into it.
    ''' </summary>
    Public Class GrilleBarBom
        Public BarAngle As Double
        Public Quantity As Integer
        Public BarCutAngle() As Single
        Public OSRadius As Single
        Public ISRadius As Single
        Private _Notches As List(Of NotchLocation)
        Public NumberOfNotches As NumberOfNotches
        Public Length As Single
        Public StartX As Double
        Public StartY As Double
        Public EndX As Double
        Public EndY As Double
        Public CenterX As Double
        Public CenterY As Double
        Public BarType As GrilleBarTypes
        Public BarType_Radius As RadiusGrilleBarBOMType
        Public BarThickness As Single
        Public EndWorkType As EndWorkTypes
        Public GrilleBar As GrilleBar
        Public BarIsWideCheckrail As Boolean
        Public bStartSplit As Boolean
        Public bEndSplit As Boolean
        Public Property Notches() As List(Of NotchLocation)
            Get
                ' The list is created on first read, so this getter never returns Nothing, even
                ' after being set to Nothing.
                If _Notches Is Nothing Then
                    _Notches = New List(Of NotchLocation)
                End If
                Return _Notches
            End Get
            Set(ByVal Value As List(Of NotchLocation))
                _Notches = Value
            End Set
        End Property
    End Class

    Public Class GrilleBarBOMList
        Inherits List(Of GrilleBarBom)
    End Class

    Public Class NotchLocationList
        Inherits List(Of NotchLocation)
    End Class

    Public Class NotchLocation
        Public x As Single
        Public y As Single
        Public Length As Single
        Public CutAngle As Single
        Public NotchType As NotchTypes
        Public NotchCenterP As Point
        Public NotchWidth As Single
        Public NotchBarThickness As Single
        Public GrilleBar As GrilleBar
        Public BarIsWideCheckrail As Boolean
    End Class

    Public Class DrawingDimensionProperties
        Public DimensionStartPoint As DimensionStartPointEnum
        Public RadiusDimensionLocation As RadiusDimensionLocationEnum
        Public NotchLocation As NotchLocationEnum
        Public DrawCutAngles As Boolean
        Public LayerName As String
        Public DrawSpokeLengths As Boolean
        Public DrawGrilleDimensions As Boolean
        Public GrilleDimensionType As GrilleDimensionTypes

        Public Enum DimensionStartPointEnum
            Glass
            Daylight_Opening
            End_Of_Bar
        End Enum

        Public Enum RadiusDimensionLocationEnum
            None
            Outside_Radius
            Center
            Inside_Radius
        End Enum

        Public Enum NotchLocationEnum
            Center_Of_Bar
            Notch_Reported_In_BOM
        End Enum

        Public Enum GrilleDimensionTypes
            Continuous_And_Baseline
            Continuous_Only
            Baseline_Only
        End Enum

    End Class


    Public Class DrawingDimensionPropertiesCollection
        Inherits System.Collections.CollectionBase
        Public Sub Add(ByVal mulladj As DrawingDimensionProperties)
            List.Add(mulladj)
        End Sub

        Default Public Overridable ReadOnly Property Item(ByVal index As Integer) As DrawingDimensionProperties
            Get
                ' Entries are stored untyped by CollectionBase and cast back on read; Add accepts
                ' only DrawingDimensionProperties, so the cast holds for items added through it.
                Return CType(List(index), DrawingDimensionProperties)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A custom slab priced for widths and heights within inclusive min and max limits.
    ''' </summary>
    Private Structure PTOCustomSlabDefinition
        Public MinX As Single
        Public MaxX As Single
        Public MinY As Single
        Public MaxY As Single
        Public SlabStyle As String
        Public price As Single
        Public Description As String
        Public PTO_Code As String
        Public CustomAttributes As String
        Public Sub ParseAttrituteNumbers(ByVal aStr As String)
            Dim s() As String = aStr.Split(New Char() {"|"c})
            ' Only a value with exactly five |-separated parts is parsed; any other input leaves
            ' all five fields unchanged.
            If s.Length = 5 Then
                ' Val reads the leading number and gives 0 for text with none. For example,
                ' "10|20|5|15|99.5" sets MinX 10, MaxX 20, MinY 5, MaxY 15 and price 99.5.
                Me.MinX = CType(Microsoft.VisualBasic.Val(Replace(s(0), "|", "")), Single)
                Me.MaxX = CType(Microsoft.VisualBasic.Val(Replace(s(1), "|", "")), Single)
                Me.MinY = CType(Microsoft.VisualBasic.Val(Replace(s(2), "|", "")), Single)
                Me.MaxY = CType(Microsoft.VisualBasic.Val(Replace(s(3), "|", "")), Single)
                Me.price = CType(Microsoft.VisualBasic.Val(Replace(s(4), "|", "")), Single)
            End If
        End Sub
        ''' <summary>
        ''' Both dimensions must be positive and within the inclusive limits. With the limits above,
        ''' width 12 and height 15 match, while height 16 does not.
        ''' </summary>
        Public Function CanApply(ByVal Width As Single, ByVal height As Single) As Boolean
            CanApply = False
            If Width > 0 And height > 0 Then
                If Width >= Me.MinX And Width <= Me.MaxX Then
                    If height >= Me.MinY And height <= Me.MaxY Then
                        CanApply = True
                    End If
                End If
            End If
        End Function
    End Structure

    ''' <summary>
    ''' Collects code and quantity pairs, turns the codes into an SQL IN list, takes weights back
    ''' per code, and sums weight times quantity.
    ''' </summary>
    Private Class PartCodeValueListClass

        Private Class PartInfo

            Public Code As String
            Public Quantity As Double
            Public Weight As Double

            Public Sub New(ByRef code As String, ByRef quantity As Double)
                Me.Code = code
                Me.Quantity = quantity
                Me.Weight = 0
            End Sub
        End Class

        Private m_oPartInfoList As List(Of PartInfo)

        Public Sub New()
            m_oPartInfoList = New List(Of PartInfo)
        End Sub

        Public Sub Add(ByRef partCode As String, ByRef quantity As Double)
            ' A new entry is appended on every call, with its weight at 0 until SetWeight finds
            ' its code.
            m_oPartInfoList.Add(New PartInfo(partCode, quantity))
        End Sub

        Public Function getPartsListAsStringFormattedForSQL() As String
            Dim partsList As String = ""

            Dim myPartCodeValuePaire As PartInfo
            For Each myPartCodeValuePaire In m_oPartInfoList
                If partsList <> "" Then
                    partsList = partsList + ","
                End If
                ' Each code is wrapped in single quotes, with embedded quotes doubled, so the list
                ' can sit inside IN ( ).
                partsList = partsList + "'" + Replace(myPartCodeValuePaire.Code, "'", "''") + "'"
            Next

            Return partsList
        End Function

        Public Sub SetWeight(ByVal partCode As String, ByVal partWeight As Double)
            Dim myPartInfo As PartInfo
            For Each myPartInfo In m_oPartInfoList
                ' Every entry with this code gets the weight, so repeated codes all receive it.
                If myPartInfo.Code = partCode Then
                    myPartInfo.Weight = partWeight
                End If
            Next
        End Sub

        Public Function ComputeTotalWeight() As Double
            Dim totalWeight As Double = 0

            Dim myPartInfo As PartInfo
            For Each myPartInfo In m_oPartInfoList
                ' Entries never given a weight contribute 0.
                totalWeight = totalWeight + (myPartInfo.Weight * myPartInfo.Quantity)
            Next

            Return totalWeight
        End Function
    End Class
    Private Enum BomSummaryType
        All = 0
        Labour = 1
        Parts = 2
        PaintTime = 10
        PaintPrep = 11
    End Enum
    Public Enum DimOrient
        Horizontal
        Vertical
        Aligned
    End Enum
    Public Structure EndWorkTypes
        Public StartW As String
        Public EndW As String
    End Structure
    Private Enum FieldToFilterOn
        AttrValue = 0
        Attr1 = 1
        Attr2 = 2
        Attr3 = 3
        FldDesc = 4
    End Enum
    Public Enum GATypes
        Interior
        Internal
        Exterior
    End Enum
    Public Enum GlassPricingSupplier
        Unknown
        IGP
        Robover
    End Enum
    Public Enum GrilleBOMTypes
        RunGrilleBOMs
        RunGrilleDimensionDrawing
        RunGrilleLimitations
    End Enum
    Public Structure GrilleDrawingSettingsStructure
        Public DrawGrilleDimensions As Boolean
        Public LayerName As String
    End Structure
    ' The grille settings that NonCS_BillOfMaterials' grille hooks take as GrilleBOMLogic.GrilleBOMSettings (GrilleBOMLogic
    ' is this class: a project import), with the window, glass, location and bar lists they read.
    Public Structure GrilleBOMSettings
        Public Coping_Offset_4_Sides As Single
        Public Coping_Offset As OffsetOrientation
        Public Glass_Based As Boolean
        Public Stem_Thickness_X_Intersection As Single
        Public Stem_Thickness_X_Intersection_WideCR As Single
        Public Stem_Thickness_T_Intersection As Single
        Public Radius_Stem_Thickness As Single
        Public ParseSettings As ParseSettings
        Public Bar_Width_4_Length_Calc As Single
        Public Bar_Width_4_Length_Calc_at_T_Intersection As Single
        Public BarThickness As Single
        Public HasGrilles As Boolean
        Public SplitBarAtWideCheckRail As Boolean
        Public GrilleDrawingSettings As DrawingDimensionPropertiesCollection
        Public SourceWindow As AWindow
        Public SourceGlass As Glass
        Public GrilleLocation As GATypes
        Public OriginalGrilleBOM As GrilleBarBOMList
        Public ParsedGrilleBOM As GrilleBarBOMList
        Public OriginalSurroundGrilleBOM As GrilleBarBOMList
    End Structure
    Public Enum HorizontalDimLocations
        Below
        Above
    End Enum
    Public Enum NotchTypes
        FullNotch
        HalfNotchLeft
        HalfNotchRight
    End Enum
    Public Structure NumberOfNotches
        Public StraightStraight90 As Integer
        Public StraightStraightNon90 As Integer
        Public StraightRadius As Integer
        Public RadiusRadius As Integer
        Public StraightStraight90ButtJoint As Integer
        Public StraightStraightNon90ButtJoint As Integer
        Public StraightRadiusButtJoint As Integer
    End Structure

End Class
