''' <summary>
''' The Form11 drill as the menu opens it, with its sheets and hint windows, then the rules its
''' problems rest on.
''' </summary>
Public Class Form11Tests
    Private Shared ReadOnly drill As Func(Of Form) = Function() My.Forms.Form11

    <Fact>
    Sub MenuOpensForm11()
        MenuOpens("Button1", drill)
    End Sub

    ''' <summary>
    ''' Problems 1–4 answer in slots 1–4, problem 5 in 5 and 6, problem 6 in 7 and 8, each a length.
    ''' </summary>
    <Theory>
    <InlineData(1, 1, 1), InlineData(2, 2, 2), InlineData(3, 3, 3), InlineData(4, 4, 4), InlineData(5, 5, 6), InlineData(6, 7, 8)>
    Sub EachProblemFillsItsAnswerSlotsAndMonnum(problem As Integer, first As Integer, last As Integer)
        ProblemFills(drill, problem, Enumerable.Range(first, last - first + 1).ToArray(), Function(a) Integer.Parse(a) > 0)
    End Sub

    ''' <summary>
    ''' Problem 5 answers x and y, on two lines.
    ''' </summary>
    <Fact>
    Sub AnswerDrawsTheAnswerOfTheProblemShown()
        AnswerDraws(drill, 5, 2)
    End Sub

    <Fact>
    Sub HintOpensForm15AndForm16()
        HintOpens(drill, 1, Function() My.Forms.Form15, Function() My.Forms.Form16)
    End Sub

    <Fact>
    Sub SixProblemsGoOnForm12AndTheirAnswersOnForm13()
        SheetsShow(drill, Function() My.Forms.Form12, Function() My.Forms.Form13, 8,
                   {New Point(0, 10), New Point(180, 10), New Point(360, 10), New Point(0, 48), New Point(180, 48), New Point(360, 48)})
    End Sub

    <Fact>
    Sub ClosingForm11ClosesItsSheetsAndHints()
        ClosingCloses(drill, Function() My.Forms.Form12, Function() My.Forms.Form13, Function() My.Forms.Form15, Function() My.Forms.Form16)
    End Sub

    <Fact>
    Sub SheetsCaptureTheirPictureAndReachThePrintDialog()
        SheetsPrint(drill, Function() My.Forms.Form12, Function() My.Forms.Form13)
    End Sub

    <Fact>
    Sub ClickOnTheFigureCopiesItOnlyWhenAskedTo()
        ClickCopies(drill)
    End Sub

    ''' <summary>
    ''' Kouten: the crossing of two lines, rounded to whole pixels; parallel lines have none.
    ''' </summary>
    <Fact>
    Sub KoutenFindsWhereTwoLinesCross()
        Run(Sub()
                Dim f As New Form11()
                Assert.Equal({0, 113, 130}, f.Kouten(100, 100, 300, 560, 80, 130, 550, 130))
                Assert.Equal({0, 50, 50}, f.Kouten(0, 0, 100, 100, 0, 100, 100, 0))
                Assert.Throws(Of OverflowException)(Function() f.Kouten(0, 0, 100, 0, 0, 50, 100, 50))
            End Sub)
    End Sub

    ''' <summary>
    ''' Entyou goes on past the second point, or back toward the first for a negative distance;
    ''' Tenkaiten turns clockwise on screen; twoone drops a perpendicular from C onto AB.
    ''' </summary>
    <Fact>
    Sub PointsAlongTurnedAndDroppedOntoLines()
        Run(Sub()
                Dim f As New Form11()
                Assert.Equal({0, 15, 0}, f.Entyou(0, 0, 10, 0, 5))
                Assert.Equal({0, 5, 0}, f.Entyou(0, 0, 10, 0, -5))
                Assert.Equal({0, 0, 15}, f.Entyou(0, 0, 0, 10, 5))
                Assert.Equal({0, 100, 110}, f.Tenkaiten(100, 100, 110, 100, 90))
                Assert.Equal({0, 90, 100}, f.Tenkaiten(100, 100, 110, 100, 180))
                Assert.Equal({0, 4, 0}, f.twoone(0, 0, 10, 0, 4, 7, 0))
                Assert.Equal({0, 5, 5}, f.twoone(0, 0, 10, 10, 0, 10, 0))
            End Sub)
    End Sub

    ''' <summary>
    ''' gyou2's markup: "#a/b#" stacks a fraction over a bar, a denominator of 1 leaves the plain
    ''' number, and "&amp;n&amp;" draws a root with its overline.
    ''' </summary>
    <Fact>
    Sub Gyou2DrawsFractionBarsAndRootOverlines()
        Run(Sub()
                Dim f As New Form11()
                Dim img = Field(Of Bitmap)(f, "img")
                ' Drawn at y 100: the fraction bar lies at y 125 from x 105 to 125.
                f.gyou2(100, 100, "#3/4#", 20)
                Assert.Equal(21, Dark(img, New Rectangle(105, 125, 21, 1)))
                f.gyou2(300, 100, "#3/1#", 20)
                Assert.True(Dark(img, New Rectangle(305, 125, 21, 1)) < 10)
                ' The root of one digit ends 40 px on, its overline over the last 16 at y 113.
                f.gyou2(100, 300, "&5&", 20)
                Assert.Equal(17, Dark(img, New Rectangle(124, 313, 17, 1)))
            End Sub)
    End Sub

    <Fact>
    Sub Form11Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form11())
    End Sub
End Class
