Imports System.Text.RegularExpressions

''' <summary>
''' The Form61 drill with its sheets and hint windows, then the rules its problems rest on.
''' </summary>
Public Class Form61Tests
    Private Shared ReadOnly drill As Func(Of Form) = Function() My.Forms.Form61

    <Fact>
    Sub MenuOpensForm61()
        MenuOpens("Button6", drill)
    End Sub

    ''' <summary>
    ''' Problem 1 answers a length, 2 a ratio, 3 an area ratio on two lines (slots 3 and 4), 4 a
    ''' volume ratio in slot 5, 5 a length in slot 6, and 6 a length and a ratio in slots 7 and 8.
    ''' </summary>
    <Theory>
    <InlineData(1, New Integer() {1}, "^x=\d+@cm@$")>
    <InlineData(2, New Integer() {2}, "^EH:HC=\d+:\d+$")>
    <InlineData(3, New Integer() {3, 4}, "^(△(EBF|DEF):△(CDE|ACD|ABC)|=\d+:\d+)$")>
    <InlineData(4, New Integer() {5}, "^円錐:円錐台=\d+:\d+$")>
    <InlineData(5, New Integer() {6}, "^(\d+|#\d+/\d+#)$")>
    <InlineData(6, New Integer() {7, 8}, "^(GC=(\d+|#\d+/\d+#)@cm@|FG:GH:HE=\d+:\d+:\d+)$")>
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
        HintOpens(drill, 1, Function() My.Forms.Form14, Function() My.Forms.Form36)
        HintOpens(drill, 2, Function() My.Forms.Form64)
        HintOpens(drill, 3, Function() My.Forms.Form14, Function() My.Forms.Form54)
        HintOpens(drill, 4, Function() My.Forms.Form65)
        HintOpens(drill, 5, Function() My.Forms.Form14)
        HintOpens(drill, 6, Function() My.Forms.Form66)
    End Sub

    ''' <summary>
    ''' Form63 lays answers 1–3 at x 0, 250 and 550 of img3 and 4–6 at 0, 350 and 550, scaled by 0.6.
    ''' </summary>
    <Fact>
    Sub SixProblemsGoOnForm62AndTheirAnswersOnForm63()
        SheetsShow(drill, Function() My.Forms.Form62, Function() My.Forms.Form63, 8,
                   {New Point(0, 10), New Point(150, 10), New Point(330, 10), New Point(0, 48), New Point(210, 48), New Point(330, 48)})
    End Sub

    <Fact>
    Sub ClosingForm61ClosesItsSheetsAndHints()
        ClosingCloses(drill, Function() My.Forms.Form62, Function() My.Forms.Form63, Function() My.Forms.Form14, Function() My.Forms.Form36,
                      Function() My.Forms.Form64, Function() My.Forms.Form54, Function() My.Forms.Form65, Function() My.Forms.Form66)
    End Sub

    <Fact>
    Sub SheetsCaptureTheirPictureAndReachThePrintDialog()
        SheetsPrint(drill, Function() My.Forms.Form62, Function() My.Forms.Form63)
    End Sub

    <Fact>
    Sub ClickOnTheFigureCopiesItOnlyWhenAskedTo()
        ClickCopies(drill)
    End Sub

    ''' <summary>
    ''' The ratios and fractions of problems 2, 4, 5 and 6 are in lowest terms.
    ''' </summary>
    <Fact>
    Sub RatiosAndFractionsAreInLowestTerms()
        Run(Sub()
                Dim f As New Form61()
                For k = 1 To 20
                    f.mon2()
                    f.mon4()
                    f.mon5()
                    f.mon6()
                    For Each s In {2, 5, 6, 7, 8}
                        AssertLowestTerms(f.monkotas(s))
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Tkten drops a perpendicular from the third point onto the line through the first two.
    ''' </summary>
    <Fact>
    Sub TktenFindsTheFootOfThePerpendicular()
        Run(Sub()
                Dim f As New Form61()
                Assert.Equal({0, 4, 0}, f.Tkten(0, 0, 10, 0, 4, 7))
                Assert.Equal({0, 5, 5}, f.Tkten(0, 0, 10, 10, 0, 10))
            End Sub)
    End Sub

    <Fact>
    Sub Form61Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form61())
    End Sub

    <Fact>
    Sub Form63Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form63())
    End Sub
End Class
