' Runs the rule-based checks of limitations library 225 on commons of one window and asserts the
' exact English and French messages they add. DirectSet, HybridToplite and Unit each build one
' window in one window set with a fresh LimitationErrors list, and HybridToplite starts from
' DirectSet and adds frame and colour questions. Before CalculateLimitations runs, the library is
' put in debug mode and given NoLimitValuesDataAccess. That remoting proxy reports no limitation
' values and hands every other data call to its base class. Messages wraps that load, setup and
' run for the later checks.
Imports WeltaRia
Imports Xunit

''' <summary>The limitations PK library (id 225: 081's NonCS_CalcLimitations, 260's rules, 117's CalcLimitations), loaded from
''' library\PK225.dll through TelvoTia, its rules run by CalculateLimitations on a window the test builds.</summary>
Public Class CalcLimitationsTests
    ''' <summary>A common of one direct set (product type 1) with a glass family answered and one lite that wide.</summary>
    Private Shared Function DirectSet(liteWidth As Single) As VSACommon
        Dim w As New Window()
        ' Product type 1 is cast from a plain number, and the checks treat it as a direct set.
        w.ProductType = CType(1, ProductTypes)
        Dim doorPanel As New QuestionGroup("Door Panel") With {.BackendName = "Door Panel"}
        Dim family As New Question() With {.BackendName = "Door Glass Family", .DisplayName = "Door Glass Family", .Visible = True}
        family.Answers.Add(New Answer() With {.BackendName = "Clear"})
        family.CurrentAnswer = family.Answers(0)
        doorPanel.Questions.Add(family)
        w.QuestionGroups.Add(doorPanel)
        ' This single lite's width is the value the 130 inch rule is checked against.
        w.glass.Add(New Glass() With {.Width = liteWidth})
        Dim ws As New Windowset()
        ws.Windows.Add(w)
        w.ParentWindowset = ws
        Dim common As New VSACommon()
        ' The list is created here because the checks cast it to Limitations to read the messages
        ' back, which they could not do if it were unset.
        common.LimitationErrors = New LimitationList()
        common.WindowSets.Add(ws)
        common.Windows.Add(w)
        Return common
    End Function

    <Fact>
    Public Sub RuleBasedLimitations_RefuseADirectSetLiteWiderThan130_AndPassOneAt130()
        Dim limits As Object = PKChainTests.LoadPK(225, "CalcLimitations")
        ' in debug mode both languages hold, so both messages come
        limits.DebugMode = True
        ' The proxy is set before CalculateLimitations so the run sees empty limitation values.
        limits.DataAccess = New NoLimitValuesDataAccess().Access
        Dim wide = DirectSet(131)
        limits.CalculateLimitations(wide)
        ' The same library instance serves both commons below, and each common keeps its own error
        ' list.
        Dim messages = wide.LimitationErrors.Cast(Of Limitations).Select(Function(l) l.Message).ToList()
        Assert.Contains("A direct set's glass cannot be wider than 130 inches.  Please reduce the product's width.", messages)
        ' Only the start of the French text is checked.
        Assert.Contains(messages, Function(m) m.StartsWith("Le verre d'un produit"))

        Dim at = DirectSet(130)
        limits.CalculateLimitations(at)
        ' At exactly 130 no message may mention 130, so the limit is inclusive: 131 is refused and
        ' 130 passes.
        Assert.DoesNotContain(at.LimitationErrors.Cast(Of Limitations), Function(l) l.Message.Contains("130"))
    End Sub

    ''' <summary>A direct set with a welded PVC transom on an aluminum capped frame, black outside, its custom jamb that
    ''' deep, with or without the additional options (internal only).</summary>
    Private Shared Function HybridToplite(jambDepth As Single, internalOnly As String) As VSACommon
        Dim common = DirectSet(10)
        Dim w = common.Windows(0)
        ' The lambda captures w and jambDepth. A value of Nothing makes a free numeric question
        ' holding the jamb depth, and any other value makes a question whose one answer is made
        ' current.
        Dim answer = Sub(group As String, question As String, value As String)
                         Dim g = w.QuestionGroups(group)
                         ' A group not yet on the window is created and added once, so later
                         ' questions for the same group join it.
                         If g Is Nothing Then
                             g = New QuestionGroup(group) With {.BackendName = group}
                             w.QuestionGroups.Add(g)
                         End If
                         Dim q As New Question() With {.BackendName = question, .DisplayName = question, .Visible = True}
                         If value Is Nothing Then
                             q.QuestionType = QuestionTypes.FreeNumeric
                             q.CurrentFloatValue = jambDepth
                         Else
                             q.Answers.Add(New Answer() With {.BackendName = value})
                             q.CurrentAnswer = q.Answers(0)
                         End If
                         g.Questions.Add(q)
                     End Sub
        answer("Frame", "Transom Frame Material", "Welded PVC")
        answer("Frame", "Exterior Frame Material", "Aluminum Capped Outside")
        answer("Frame", "Custom Jamb Overall Width", Nothing)
        answer("Base Color", "Exterior Aluminum Base Color", "Black (K-90421)")
        ' internalOnly becomes the single answer, so "Yes" or "No" is what the rules read for the
        ' internal options.
        answer("Unit Type", "Show Additional Options  (Internal Only)", internalOnly)
        Return common
    End Function

    <Fact>
    Public Sub RuleBasedLimitations_AHybridTopliteNeedsA6_58Jamb_Or6_14WithTheInternalOptions()
        Dim limits As Object = PKChainTests.LoadPK(225, "CalcLimitations")
        limits.DebugMode = True
        limits.DataAccess = New NoLimitValuesDataAccess().Access
        ' Each call builds a new common but reuses the one library instance loaded above.
        Dim messages = Function(depth As Single, internalOnly As String)
                           Dim common = HybridToplite(depth, internalOnly)
                           limits.CalculateLimitations(common)
                           Return common.LimitationErrors.Cast(Of Limitations).Select(Function(l) l.Message).ToList()
                       End Function
        ' Assert.Contains on a list needs an exact element match, so these texts must agree with
        ' the library's character for character, spacing included.
        Const min658 = "Hybrid Toplites are only available on doors with a  minimum jamb depth of 6 5/8"""
        Const min614 = "Hybrid Toplites are only available on doors with a minimum jamb depth of 6 1/4"""

        ' 6.5 is under 6 5/8 (6.625), so without the internal options the 6 5/8 message must
        ' appear.
        Assert.Contains(min658, messages(6.5F, "No"))
        ' with the internal options 6 1/2" is deep enough, 6" is not
        Dim internal65 = messages(6.5F, "Yes")
        ' With the internal options, 6.5 meets the 6 1/4 (6.25) minimum, so neither minimum may be
        ' reported.
        Assert.DoesNotContain(min658, internal65)
        Assert.DoesNotContain(min614, internal65)
        ' 6.0 is under 6.25, so even with the internal options the 6 1/4 message must appear.
        Assert.Contains(min614, messages(6.0F, "Yes"))
    End Sub

    ''' <summary>A unit of that product type and series, in a window set of the same type, that wide, its questions
    ''' answered (group, question, answer, shown or hidden).</summary>
    Private Shared Function Unit(productType As Integer, series As Integer, frameWidth As Single, ParamArray answers As Object()()) As VSACommon
        Dim w As New Window()
        w.ProductType = CType(productType, ProductTypes)
        w.SeriesID = series
        w.Dimensions.Add(New Dimension("Frame Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.BackendName = "Frame Width", .Value = frameWidth, .Visible = True})
        ' Each answer is an untyped array of group, question, answer and shown flag, converted
        ' with CStr and CBool.
        For Each a In answers
            Dim g = w.QuestionGroups(CStr(a(0)))
            ' A group missing from the window is created once, and later answers for the same
            ' group reuse it.
            If g Is Nothing Then
                g = New QuestionGroup(CStr(a(0))) With {.BackendName = CStr(a(0))}
                w.QuestionGroups.Add(g)
            End If
            ' The fourth item sets the question's visibility, so a check can hide a question while
            ' its answer stays current.
            Dim q As New Question() With {.BackendName = CStr(a(1)), .DisplayName = CStr(a(1)), .Visible = CBool(a(3))}
            q.Answers.Add(New Answer() With {.BackendName = CStr(a(2))})
            q.CurrentAnswer = q.Answers(0)
            g.Questions.Add(q)
        Next
        ' The window set gets the same product type as its window.
        Dim ws As New Windowset() With {.ProductType = CType(productType, ProductTypes)}
        ws.Windows.Add(w)
        w.ParentWindowset = ws
        Dim common As New VSACommon()
        common.LimitationErrors = New LimitationList()
        common.WindowSets.Add(ws)
        common.Windows.Add(w)
        Return common
    End Function

    ''' <summary>The limitation messages of that unit, in debug mode (both languages).</summary>
    Private Shared Function Messages(common As VSACommon) As List(Of String)
        ' A fresh library is loaded for each common, so no state carries from one case to the
        ' next.
        Dim limits As Object = PKChainTests.LoadPK(225, "CalcLimitations")
        limits.DebugMode = True
        limits.DataAccess = New NoLimitValuesDataAccess().Access
        limits.CalculateLimitations(common)
        Return common.LimitationErrors.Cast(Of Limitations).Select(Function(l) l.Message).ToList()
    End Function

    <Fact>
    Public Sub RuleBasedLimitations_ACenterPanelPatioDoorTooWideGetsItsSeriesLimitInFrenchAndEnglish()
        Const fr = "La largeur maximale de nos portes patio est "
        Const en = "The maximum width or our patio doors is "
        Const enType = "The maximum width of this type of patio door is "
        ' series (5 wood, 21 swing door, 2 wood casement), internal options, width, the limit and its English text
        For Each c In {({5, "No", 150, "141 1/2", en}), ({5, "Yes", 180, "177 1/4", en}),
                       ({21, "No", 150, "141 1/4", en}), ({21, "Yes", 180, "177 1/8", en}),
                       ({2, "No", 150, "142 1/2", enType}), ({2, "Yes", 180, "178 1/4", enType})}
            ' Each case uses product type 25 with a width above its limit. For example, series 5
            ' without the internal options is 150 wide against 141 1/2, so both the French and the
            ' English text ending in 141 1/2 and an inch mark must be present. Series 2 expects
            ' the "this type of patio door" English wording.
            Dim found = Messages(Unit(25, CInt(c(0)), CSng(c(2)),
                                      {"Unit Type", "Operating Panel (Exterior View)", "Center Panel Operating Right", True},
                                      {"Unit Type", "Show Additional Options  (Internal Only)", c(1), True}))
            Assert.Contains(fr & CStr(c(3)) & """", found)
            Assert.Contains(CStr(c(4)) & CStr(c(3)) & """", found)
        Next
    End Sub

    <Fact>
    Public Sub RuleBasedLimitations_ACreamWhiteDoorsLockColourIsCheckedOnlyWhenShown()
        Const notMatching = "You have selected a Cream White color for your door while you handle color is not. Please validate that this is what you want."
        ' Only the shown flag of the brass lock colour varies, while the cream white base colour
        ' and the lock type stay fixed.
        Dim messagesWith = Function(shown As Boolean) Messages(Unit(1, 19, 36,
                                                                    {"Hardware", "Lock Type", "Mortise One Point", True},
                                                                    {"Base Color", "Exterior Aluminum Base Color", "White #137 (Cream)", True},
                                                                    {"Hardware", "Lock Color", "Brass", shown}))
        ' The mismatch message appears when the lock colour is shown and not when it is hidden,
        ' even though Brass stays its current answer in both cases.
        Assert.Contains(notMatching, messagesWith(True))
        Assert.DoesNotContain(notMatching, messagesWith(False))
    End Sub
End Class

''' <summary>The message data layer, for a product that has no limitation values of its own.</summary>
Friend Class NoLimitValuesDataAccess : Inherits MessageDataAccess
    ''' <summary>
    ''' Every call made through the transparent proxy arrives here as a remoting message.
    ''' </summary>
    Public Overrides Function Invoke(msg As System.Runtime.Remoting.Messaging.IMessage) As System.Runtime.Remoting.Messaging.IMessage
        Dim c = DirectCast(msg, System.Runtime.Remoting.Messaging.IMethodCallMessage)
        ' GetLimitationValues returns an empty LimitationValueList with no out arguments. Any
        ' other method is left to the base class's Invoke.
        If c.MethodName = "GetLimitationValues" Then Return New System.Runtime.Remoting.Messaging.ReturnMessage(New LimitationValueList(), Nothing, 0, c.LogicalCallContext, c)
        Return MyBase.Invoke(msg)
    End Function
End Class
