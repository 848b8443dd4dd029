''' <summary>
''' The Form21 drill (DE // BC in triangle ABC) with its sheets and hint, then the rules its
''' problems rest on.
''' </summary>
Public Class Form21Tests
    Private Shared ReadOnly drill As Func(Of Form) = Function() My.Forms.Form21

    <Fact>
    Sub MenuOpensForm21()
        MenuOpens("Button2", drill)
    End Sub

    ''' <summary>
    ''' Each problem answers one length, in its own slot.
    ''' </summary>
    <Theory>
    <InlineData(1), InlineData(2), InlineData(3), InlineData(4), InlineData(5), InlineData(6)>
    Sub EachProblemFillsItsAnswerSlotAndMonnum(problem As Integer)
        ProblemFills(drill, problem, {problem}, Function(a) Integer.Parse(a) > 0)
    End Sub

    <Fact>
    Sub AnswerDrawsTheAnswerOfTheProblemShown()
        AnswerDraws(drill, 6, 1)
    End Sub

    <Fact>
    Sub HintOpensForm14()
        HintOpens(drill, 3, Function() My.Forms.Form14)
    End Sub

    <Fact>
    Sub SixProblemsGoOnForm22AndTheirAnswersOnForm23()
        SheetsShow(drill, Function() My.Forms.Form22, Function() My.Forms.Form23, 6,
                   {New Point(0, 10), New Point(180, 10), New Point(360, 10), New Point(0, 48), New Point(180, 48), New Point(360, 48)})
    End Sub

    <Fact>
    Sub ClosingForm21ClosesItsSheetsAndHint()
        ClosingCloses(drill, Function() My.Forms.Form22, Function() My.Forms.Form23, Function() My.Forms.Form14)
    End Sub

    <Fact>
    Sub SheetsCaptureTheirPictureAndReachThePrintDialog()
        SheetsPrint(drill, Function() My.Forms.Form22, Function() My.Forms.Form23)
    End Sub

    <Fact>
    Sub ClickOnTheFigureCopiesItOnlyWhenAskedTo()
        ClickCopies(drill)
    End Sub

    ''' <summary>
    ''' Senatai measures a side in whole pixels, then (modori 0 and 1) in units of bai, rounded;
    ''' modori 2 gives the pixels. Measuring with write False draws nothing.
    ''' </summary>
    <Fact>
    Sub SenataiMeasuresSidesInUnitsOfBai()
        Run(Sub()
                Dim f As New Form21()
                Dim img = Field(Of Bitmap)(f, "img")
                Assert.Equal(15, f.Senatai(300, 150, 100, 480, 25, 1, "", False, 1, False))
                Assert.Equal(16, f.Senatai(0, 0, 300, 400, 32, 1, "", False, 1, False))
                Assert.Equal(500, f.Senatai(0, 0, 300, 400, 32, 1, "", False, 2, False))
                Assert.Equal(0, Dark(img, New Rectangle(0, 0, 600, 600)))
                f.Senatai(100, 100, 400, 500, 25, 1, "x", False, 2, True)
                Assert.True(Dark(img, New Rectangle(0, 0, 600, 600)) > 0)
            End Sub)
    End Sub

    ''' <summary>
    ''' Kouten puts D and E where DE crosses AB and AC.
    ''' </summary>
    <Fact>
    Sub KoutenPutsDAndEOnTheSides()
        Run(Sub()
                Dim f As New Form21()
                Assert.Equal({0, 200, 300}, f.Kouten(100, 480, 300, 120, 100, 300, 500, 300))
            End Sub)
    End Sub

    <Fact>
    Sub Form21Ruto1DrawsARootOfOneFoldedOnce()
        RootOfOneFoldsIntoOneDigit(Function() New Form21())
    End Sub
End Class
