''' <summary>
''' The Form31 drill (ED // BC, with A between the parallels) with its sheets and hint, then the rules its
''' problems rest on.
''' </summary>
Public Class Form31Tests
    Private Shared ReadOnly drill As Func(Of Form) = Function() My.Forms.Form31

    <Fact>
    Sub MenuOpensForm31()
        MenuOpens("Button3", drill)
    End Sub

    ''' <summary>
    ''' Each problem answers one length, in its own slot: a whole number or a fraction "#n/d#".
    ''' </summary>
    <Theory>
    <InlineData(1), InlineData(2), InlineData(3), InlineData(4), InlineData(5), InlineData(6)>
    Sub EachProblemFillsItsAnswerSlotAndMonnum(problem As Integer)
        ProblemFills(drill, problem, {problem}, Function(a) Text.RegularExpressions.Regex.IsMatch(a, "^([1-9][0-9]*|#[1-9][0-9]*/[1-9][0-9]*#)$"))
    End Sub

    <Fact>
    Sub AnswerDrawsTheAnswerOfTheProblemShown()
        AnswerDraws(drill, 6, 1)
    End Sub

    ''' <summary>
    ''' Problems 1–5 share the hint Form34, problem 6 has Form35 alone.
    ''' </summary>
    <Fact>
    Sub HintOpensForm34ForProblems1To5AndForm35ForProblem6()
        HintOpens(drill, 5, Function() My.Forms.Form34)
        HintOpens(drill, 6, Function() My.Forms.Form35)
        Run(Sub()
                drill().Show()
                Click(drill(), "Button6")
                Click(drill(), "Button9")
                Assert.False(My.Forms.Form34.Visible)
            End Sub)
    End Sub

    <Fact>
    Sub SixProblemsGoOnForm32AndTheirAnswersOnForm33()
        SheetsShow(drill, Function() My.Forms.Form32, Function() My.Forms.Form33, 6,
                   {New Point(0, 10), New Point(180, 10), New Point(360, 10), New Point(0, 48), New Point(180, 48), New Point(360, 48)})
    End Sub

    <Fact>
    Sub ClosingForm31ClosesItsSheetsAndHints()
        ClosingCloses(drill, Function() My.Forms.Form32, Function() My.Forms.Form33, Function() My.Forms.Form34, Function() My.Forms.Form35)
    End Sub

    <Fact>
    Sub SheetsCaptureTheirPictureAndReachThePrintDialog()
        SheetsPrint(drill, Function() My.Forms.Form32, Function() My.Forms.Form33)
    End Sub

    <Fact>
    Sub ClickOnTheFigureCopiesItOnlyWhenAskedTo()
        ClickCopies(drill)
    End Sub

    ''' <summary>
    ''' Problem 2's AE = AD·AC / AB is kept whole, or reduced to lowest terms below 100.
    ''' </summary>
    <Fact>
    Sub Problem2ReducesItsFractionalAnswer()
        Run(Sub()
                Dim f As New Form31()
                For k = 1 To 40
                    f.mon2()
                    Assert.Matches("^(\d+|#\d{1,2}/\d+#)$", f.monkotas(2))
                    AssertLowestTerms(f.monkotas(2))
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Kouten puts A where BD and CE cross.
    ''' </summary>
    <Fact>
    Sub KoutenPutsAWhereTheLinesCross()
        Run(Sub()
                Dim f As New Form31()
                Assert.Equal({0, 300, 330}, f.Kouten(100, 530, 400, 230, 500, 530, 200, 230))
            End Sub)
    End Sub

    <Fact>
    Sub Form31Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form31())
    End Sub
End Class
