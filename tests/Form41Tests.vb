Imports System.Text.RegularExpressions

''' <summary>
''' The Form41 drill with its sheets and hint windows, then the rules its problems rest on.
''' </summary>
Public Class Form41Tests
    Private Shared ReadOnly drill As Func(Of Form) = Function() My.Forms.Form41

    <Fact>
    Sub MenuOpensForm41()
        MenuOpens("Button4", drill)
    End Sub

    ''' <summary>
    ''' Problems 1 and 2 answer a length, 3 and 4 a ratio, a length or an area ratio, 5 a length
    ''' and an angle in slots 5 and 6, and 6 a perimeter in slot 7.
    ''' </summary>
    <Theory>
    <InlineData(1, New Integer() {1}, "^\d+$")>
    <InlineData(2, New Integer() {2}, "^\d+$")>
    <InlineData(3, New Integer() {3}, "^(BE:EF:FG=\d+:\d+:\d+|FG=(\d+|#\d+/\d+#)@cm@|面積比　\d+:\d+)$")>
    <InlineData(4, New Integer() {4}, "^(BF:FG:GE=\d+:\d+:\d+|GE=(\d+|#\d+/\d+#)@cm@|面積比　\d+:\d+)$")>
    <InlineData(5, New Integer() {5, 6}, "^\d+$")>
    <InlineData(6, New Integer() {7}, "^(AB\+BC\+CA|ED\+DF\+FE)=\d+$")>
    Sub EachProblemFillsItsAnswerSlotsAndMonnum(problem As Integer, slots As Integer(), pattern As String)
        ProblemFills(drill, problem, slots, Function(a) Regex.IsMatch(a, pattern))
    End Sub

    ''' <summary>
    ''' Problem 5 answers x and y, on two lines.
    ''' </summary>
    <Fact>
    Sub AnswerDrawsTheAnswerOfTheProblemShown()
        AnswerDraws(drill, 5, 2)
    End Sub

    <Fact>
    Sub HintOpensTheWindowsOfEachProblem()
        HintOpens(drill, 1, Function() My.Forms.Form44)
        HintOpens(drill, 2, Function() My.Forms.Form45)
        HintOpens(drill, 3, Function() My.Forms.Form46, Function() My.Forms.Form47)
        HintOpens(drill, 4, Function() My.Forms.Form48, Function() My.Forms.Form49)
        HintOpens(drill, 5, Function() My.Forms.Form36)
        HintOpens(drill, 6, Function() My.Forms.Form36)
    End Sub

    <Fact>
    Sub SixProblemsGoOnForm42AndTheirAnswersOnForm43()
        SheetsShow(drill, Function() My.Forms.Form42, Function() My.Forms.Form43, 7,
                   {New Point(0, 10), New Point(150, 10), New Point(300, 10), New Point(0, 48), New Point(210, 48), New Point(390, 48)})
    End Sub

    ''' <summary>
    ''' Form49, the second hint of problem 4, closes with the rest.
    ''' </summary>
    <Fact>
    Sub ClosingForm41ClosesItsSheetsAndHints()
        ClosingCloses(drill, Function() My.Forms.Form42, Function() My.Forms.Form43, Function() My.Forms.Form44, Function() My.Forms.Form45,
                      Function() My.Forms.Form46, Function() My.Forms.Form47, Function() My.Forms.Form48, Function() My.Forms.Form49, Function() My.Forms.Form36)
    End Sub

    <Fact>
    Sub SheetsCaptureTheirPictureAndReachThePrintDialog()
        SheetsPrint(drill, Function() My.Forms.Form42, Function() My.Forms.Form43)
    End Sub

    <Fact>
    Sub ClickOnTheFigureCopiesItOnlyWhenAskedTo()
        ClickCopies(drill)
    End Sub

    ''' <summary>
    ''' The ratios, fractions and area ratios of problems 3 and 4 are in lowest terms.
    ''' </summary>
    <Fact>
    Sub Problems3And4AnswerInLowestTerms()
        Run(Sub()
                Dim f As New Form41()
                For k = 1 To 30
                    f.mon3()
                    f.mon4()
                    AssertLowestTerms(f.monkotas(3))
                    AssertLowestTerms(f.monkotas(4))
                Next
            End Sub)
    End Sub

    <Fact>
    Sub Form41Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form41())
    End Sub
End Class
