Imports System.Text.RegularExpressions

''' <summary>
''' The Form51 drill with its sheets and hint windows, then the rules its problems rest on.
''' </summary>
Public Class Form51Tests
    Private Shared ReadOnly drill As Func(Of Form) = Function() My.Forms.Form51

    <Fact>
    Sub MenuOpensForm51()
        MenuOpens("Button5", drill)
    End Sub

    ''' <summary>
    ''' Problem 1 answers a three-part ratio along BD, 2 the ratio AG:GB, 3 and 4 a length, 5 BH,
    ''' and 6 an area ratio on two lines, in slots 6 and 7.
    ''' </summary>
    <Theory>
    <InlineData(1, New Integer() {1}, "^(BG:GI:ID|BI:IG:GD)=\d+:\d+:\d+$")>
    <InlineData(2, New Integer() {2}, "^AG:GB=\d:\d$")>
    <InlineData(3, New Integer() {3}, "^\d+$")>
    <InlineData(4, New Integer() {4}, "^\d+$")>
    <InlineData(5, New Integer() {5}, "^BH=(\d+|#\d+/\d+#)$")>
    <InlineData(6, New Integer() {6, 7}, "^(△AED：△ABE：△EBC|=\d+:\d+:\d+)$")>
    Sub EachProblemFillsItsAnswerSlotsAndMonnum(problem As Integer, slots As Integer(), pattern As String)
        ProblemFills(drill, problem, slots, Function(a) Regex.IsMatch(a, pattern))
    End Sub

    ''' <summary>
    ''' Problem 6 answers on two lines.
    ''' </summary>
    <Fact>
    Sub AnswerDrawsTheAnswerOfTheProblemShown()
        AnswerDraws(drill, 6, 2)
    End Sub

    <Fact>
    Sub HintOpensTheWindowsOfEachProblem()
        HintOpens(drill, 1, Function() My.Forms.Form14, Function() My.Forms.Form35, Function() My.Forms.Form46)
        HintOpens(drill, 2, Function() My.Forms.Form14)
        HintOpens(drill, 3, Function() My.Forms.Form36)
        HintOpens(drill, 4, Function() My.Forms.Form36)
        HintOpens(drill, 5, Function() My.Forms.Form14)
        HintOpens(drill, 6, Function() My.Forms.Form14, Function() My.Forms.Form54)
    End Sub

    ''' <summary>
    ''' Form53 lays answers 1–3 at x 0, 400 and 700 of img3 and 4–6 at 0, 200 and 450, scaled by 0.6.
    ''' </summary>
    <Fact>
    Sub SixProblemsGoOnForm52AndTheirAnswersOnForm53()
        SheetsShow(drill, Function() My.Forms.Form52, Function() My.Forms.Form53, 7,
                   {New Point(0, 10), New Point(240, 10), New Point(420, 10), New Point(0, 48), New Point(120, 48), New Point(270, 48)})
    End Sub

    <Fact>
    Sub ClosingForm51ClosesItsSheetsAndHints()
        ClosingCloses(drill, Function() My.Forms.Form52, Function() My.Forms.Form53, Function() My.Forms.Form14, Function() My.Forms.Form35,
                      Function() My.Forms.Form46, Function() My.Forms.Form36, Function() My.Forms.Form54)
    End Sub

    <Fact>
    Sub SheetsCaptureTheirPictureAndReachThePrintDialog()
        SheetsPrint(drill, Function() My.Forms.Form52, Function() My.Forms.Form53)
    End Sub

    <Fact>
    Sub ClickOnTheFigureCopiesItOnlyWhenAskedTo()
        ClickCopies(drill)
    End Sub

    ''' <summary>
    ''' Problem 1's ratio is in lowest terms even where the common factor is over 500: seeds 225 and
    ''' 300 make figures whose three parts share such a factor (they gave 3:3:3 and 2:2:2).
    ''' </summary>
    <Fact>
    Sub Problem1GivesItsRatioInLowestTerms()
        Run(Sub()
                Dim f As New Form51()
                For Each seed In {225, 300, 1, 2, 3}
                    GetType(Form51).GetField("rnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, New Random(seed))
                    f.mon1()
                    AssertLowestTerms(f.monkotas(1))
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Problem 5's BH is whole, or a fraction in lowest terms.
    ''' </summary>
    <Fact>
    Sub Problem5GivesBHInLowestTerms()
        Run(Sub()
                Dim f As New Form51()
                For k = 1 To 30
                    f.mon5()
                    AssertLowestTerms(f.monkotas(5))
                Next
            End Sub)
    End Sub

    <Fact>
    Sub Form51Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form51())
    End Sub

    <Fact>
    Sub Form53Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form53())
    End Sub

    ''' <summary>
    ''' Form53 states the midpoint theorem with DE, the segment joining the midpoints, parallel to BC.
    ''' </summary>
    <Fact>
    Sub Form53StatesTheMidpointTheoremWithDEParallelToBC()
        Run(Sub() Assert.Equal("DE//BC", New Form53().Label12.Text))
    End Sub
End Class
